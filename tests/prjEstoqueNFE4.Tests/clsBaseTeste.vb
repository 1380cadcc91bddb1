Imports System.Data.SqlClient
Imports System.Threading

''' <summary>
''' Fixture of a test class: a fresh database on the SQL Server stand-in (SQLSTUB_PORT,
''' SQLSTUB_PASSWORD; the stand-in creates a missing database from the program's script), the
''' program pointed at it as the program does it (INI [DataBase] Server beside the exe), and
''' every call into the program made on one thread with a message loop, as in the program (the
''' default form instances belong to a thread). A timer on that thread answers the login dialog
''' (as a user would: user, password, database, OK) and closes each MsgBox, keeping its text.
''' </summary>
Public Class clsBaseTeste
    Implements IDisposable

    Public mDatabase As String
    Public mSenhaSa As String
    Public mPorta As String
    ' What the login dialog is answered with, and what runs when it shows (before OK).
    Public mUsuario As String
    Public mSenha As String
    Public mAoLogin As Action
    Public mLogins As Integer
    ' Texts of the MsgBoxes shown, in order.
    Public mMensagens As New List(Of String)
    ' True: a MsgBox that asks is answered Yes (else each MsgBox is closed).
    Public mSim As Boolean
    ' The answer (OK) to the next InputBox; Nothing leaves it open.
    Public mEntrada As String

    Private mThread As Thread
    Private mTela As Control
    Private mTimer As Windows.Forms.Timer
    Private mfResponde As Boolean

    ''' <summary>
    ''' Once a process: both parts' settings (the licence service's address, pointed by .ci/test at
    ''' its stand-in) from this test's .config, as Mono's settings provider reads only the entry
    ''' assembly's .config and a test process has none.
    ''' </summary>
    Shared Sub New()
        For Each lcAsm As Reflection.Assembly In {GetType(prjEstoqueNFE4.frmMainNFE).Assembly, GetType(NorreRen.modEnvia).Assembly}
            Dim lcNome As String = lcAsm.GetName.Name & ".My.MySettings"
            Dim lcSettings As Configuration.ApplicationSettingsBase = lcAsm.GetType(lcNome).GetProperty("Default").GetValue(Nothing)
            For Each lcSet As Configuration.SettingElement In CType(Configuration.ConfigurationManager.GetSection("applicationSettings/" & lcNome), Configuration.ClientSettingsSection).Settings
                lcSettings(lcSet.Name) = lcSet.Value.ValueXml.InnerText
            Next
        Next
    End Sub

    Public Sub New()
        Dim lcPronto As New ManualResetEvent(False)
        Dim lcDir As String = IO.Path.GetDirectoryName(GetType(prjEstoqueNFE4.frmMainNFE).Assembly.Location)

        mPorta = Environment.GetEnvironmentVariable("SQLSTUB_PORT")
        mSenhaSa = Environment.GetEnvironmentVariable("SQLSTUB_PASSWORD")
        mDatabase = "teste" & Guid.NewGuid.ToString("N").Substring(0, 10)

        ' The program folder as shipped: the INI that points at this machine and the data files
        ' that the first sa login loads (the loaders rename them once loaded).
        IO.File.WriteAllText(IO.Path.Combine(lcDir, "prjEstoqueNFE4.ini"), "[DataBase]" & vbCrLf & "Server=127.0.0.1," & mPorta & vbCrLf & "Catalogo=127.0.0.1," & mPorta & vbCrLf)
        For Each lcArq As String In {"SysCidades.csv", "paises.txt", "Clientes.LST"}
            Dim lcCarregado As String = IO.Path.Combine(lcDir, IO.Path.GetFileNameWithoutExtension(lcArq) & Left(IO.Path.GetExtension(lcArq), 3) & "1")
            If IO.File.Exists(lcCarregado) And Not IO.File.Exists(IO.Path.Combine(lcDir, lcArq)) Then IO.File.Move(lcCarregado, IO.Path.Combine(lcDir, lcArq))
        Next

        ' Mono's file dialogs open in the folder they showed last, kept in ~/.mono/mwf_config (LastFolder) from
        ' an earlier run; when it is gone they show a Desktop folder that refuses a typed full path: the program folder here.
        GetType(Form).Assembly.GetType("System.Windows.Forms.MWFConfig").GetMethod("SetValue").Invoke(Nothing, {"FileDialog", "LastFolder", lcDir})
        mThread = New Thread(Sub()
                                 mTela = New Control
                                 mTela.CreateControl()
                                 Dim lnHandle As IntPtr = mTela.Handle
                                 mTimer = New Windows.Forms.Timer With {.Interval = 50}
                                 AddHandler mTimer.Tick, AddressOf mSubResponde
                                 mTimer.Start()
                                 ' The program's Idle handler, which My.Application's Startup adds (no application framework runs here), on
                                 ' this thread; an idle pass during which Mono's finalizer drops a form from OpenForms is skipped.
                                 Dim lcReabilita As Reflection.MethodInfo = GetType(prjEstoqueNFE4.My.MyApplication).GetMethod("mSubReabilitaForms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                 AddHandler Application.Idle, Sub(s, e)
                                                                  Try
                                                                      If Thread.CurrentThread Is mThread Then lcReabilita.Invoke(prjEstoqueNFE4.My.MyProject.Application, {s, e})
                                                                  Catch ex As Reflection.TargetInvocationException
                                                                  End Try
                                                              End Sub
                                 lcPronto.Set()
                                 ' Mono's message loop can throw from its own painting (Hwnd.AddInvalidArea) while
                                 ' a fixture ends; the loop goes on then instead of ending the test process.
                                 Do
                                     Try
                                         Application.Run()
                                         Exit Do
                                     Catch ex As NullReferenceException
                                     End Try
                                 Loop
                             End Sub)
        mThread.SetApartmentState(ApartmentState.STA)
        mThread.IsBackground = True
        mThread.Start()
        lcPronto.WaitOne()
    End Sub

    ''' <summary>Runs vAcao on the program's thread and returns its result.</summary>
    Public Function gFunExecuta(Of T)(ByVal vAcao As Func(Of T)) As T
        Return CType(mTela.Invoke(vAcao), T)
    End Function

    Public Sub gSubExecuta(ByVal vAcao As Action)
        mTela.Invoke(vAcao)
    End Sub

    ''' <summary>
    ''' The login as frmMain_Load does it (machine name, frmUSULogin, gFunAbreFechaBase(True));
    ''' vRet True returns False on a failed open instead of ending the process.
    ''' </summary>
    Public Function gFunEntra(ByVal vUsuario As String, ByVal vSenha As String, Optional ByVal vRet As Boolean = True) As Boolean
        mUsuario = vUsuario
        mSenha = vSenha
        Return gFunExecuta(Function()
                               If gMachineName = "" Then gMachineName = gFunGetCurrentMachineName()
                               prjEstoqueNFE4.My.MyProject.Forms.frmUSULogin.ShowDialog()
                               Return gFunAbreFechaBase(True, vRet)
                           End Function)
    End Function

    ''' <summary>Opens the main window as the program does (its Load runs the start).</summary>
    Public Function gFunAbreJanelaPrincipal(ByVal vUsuario As String, ByVal vSenha As String) As frmMainNFE
        mUsuario = vUsuario
        mSenha = vSenha
        Return gFunExecuta(Function()
                               ' A new start: no window of an earlier start stays open.
                               mSubFechaTelas()
                               ' The program's main form is the default instance (MainForm), which the code names (e.g. MdiParent = frmMainNFE).
                               Dim lcMain As frmMainNFE = prjEstoqueNFE4.My.MyProject.Forms.frmMainNFE
                               lcMain.Show()
                               Return lcMain
                           End Function)
    End Function

    ''' <summary>Waits (the program's thread running) until vCond holds or 10 s pass.</summary>
    Public Function gFunEspera(ByVal vCond As Func(Of Boolean)) As Boolean
        For lnI As Integer = 1 To 200
            If gFunExecuta(vCond) Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    ''' <summary>Reads the database as sa: the first column of the first row (Nothing if none).</summary>
    Public Function gFunLeValor(ByVal vSQL As String) As Object
        Using lcCon As New SqlConnection("server=127.0.0.1," & mPorta & ";User ID=sa;Password=" & mSenhaSa & ";Initial Catalog=" & mDatabase)
            lcCon.Open()
            Using lcCmd As New SqlCommand(vSQL, lcCon)
                Dim lcValor As Object = lcCmd.ExecuteScalar()
                Return If(lcValor Is DBNull.Value, Nothing, lcValor)
            End Using
        End Using
    End Function

    Public Sub gSubGrava(ByVal vSQL As String, ParamArray vValores() As Object)
        Using lcCon As New SqlConnection("server=127.0.0.1," & mPorta & ";User ID=sa;Password=" & mSenhaSa & ";Initial Catalog=" & mDatabase)
            lcCon.Open()
            Using lcCmd As New SqlCommand(vSQL, lcCon)
                For lnI As Integer = 0 To UBound(vValores)
                    lcCmd.Parameters.AddWithValue("@p" & lnI, vValores(lnI))
                Next
                lcCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The statements the stand-in refused in this class's database, from its log (SQLSTUB_LOG,
    ''' else the --log of the stand-in listening on SQLSTUB_PORT): "ERROR n (spid, db): message" and
    ''' the statement.
    ''' </summary>
    Public Function gFunErrosSQL() As List(Of String)
        Dim lcLog As String = Environment.GetEnvironmentVariable("SQLSTUB_LOG")
        Dim lcErros As New List(Of String)
        Dim lcLinhas() As String

        If lcLog = "" Then
            For Each lcProc As String In IO.Directory.GetDirectories("/proc")
                Try
                    Dim lcArgs() As String = IO.File.ReadAllText(lcProc & "/cmdline").Split(ChrW(0))
                    If Array.IndexOf(lcArgs, "--port") >= 0 AndAlso lcArgs(Array.IndexOf(lcArgs, "--port") + 1) = mPorta AndAlso Array.IndexOf(lcArgs, "--log") >= 0 Then
                        lcLog = lcArgs(Array.IndexOf(lcArgs, "--log") + 1)
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        Assert.True(IO.File.Exists(lcLog), "log do SQL Server não encontrado: " & lcLog)

        Using lcArq As New IO.FileStream(lcLog, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            lcLinhas = New IO.StreamReader(lcArq).ReadToEnd().Split(vbLf)
        End Using
        For lnI As Integer = 0 To lcLinhas.Length - 1
            If Text.RegularExpressions.Regex.IsMatch(lcLinhas(lnI), "\sERROR \d+ \(spid \d+, " & mDatabase & "\):") Then
                lcErros.Add(lcLinhas(lnI).Trim() & If(lnI + 1 < lcLinhas.Length, vbLf & lcLinhas(lnI + 1).Trim(), ""))
            End If
        Next
        Return lcErros
    End Function

    ''' <summary>Answers the login dialog and closes each MsgBox, on the program's thread.</summary>
    Private Sub mSubResponde(ByVal sender As Object, ByVal e As EventArgs)
        If mfResponde Then Exit Sub
        mfResponde = True
        Try
            For Each lcForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If lcForm.GetType.Name = "MessageBoxForm" Then
                    mMensagens.Add(CStr(lcForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(lcForm)))
                    Dim lcSim As Button = lcForm.Controls.OfType(Of Button).FirstOrDefault(Function(b) mSim And b.Text = "Yes")
                    If lcSim IsNot Nothing Then lcSim.PerformClick() Else lcForm.Close()
                ElseIf mEntrada IsNot Nothing AndAlso lcForm.GetType Is GetType(Form) AndAlso lcForm.Visible AndAlso lcForm.Modal AndAlso TypeOf lcForm.AcceptButton Is Button Then
                    ' Microsoft.VisualBasic's InputBox: a plain form with one text box and OK
                    lcForm.Controls.OfType(Of TextBox).Single().Text = mEntrada
                    mEntrada = Nothing
                    DirectCast(lcForm.AcceptButton, Button).PerformClick()
                ElseIf TypeOf lcForm Is frmUSULogin AndAlso lcForm.Visible AndAlso lcForm.Modal Then
                    Dim lcLogin As frmUSULogin = DirectCast(lcForm, frmUSULogin)
                    mLogins += 1
                    If mAoLogin IsNot Nothing Then mAoLogin()
                    lcLogin.txtIdeUsu.Text = mUsuario
                    lcLogin.txtSenha.Text = mSenha
                    lcLogin.txtDatabase.Text = mDatabase
                    lcLogin.cmdOK.PerformClick()
                End If
            Next
        Finally
            mfResponde = False
        End Try
    End Sub

    Private Sub mSubFechaTelas()
        For Each lcForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            lcForm.Close()
            lcForm.Dispose()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            gSubExecuta(Sub()
                            mTimer.Stop()
                            mSubFechaTelas()
                            If gdbsys IsNot Nothing AndAlso gdbsys.State = ConnectionState.Open Then gdbsys.Close()
                            If gDBCep IsNot Nothing AndAlso gDBCep.State = ConnectionState.Open Then gDBCep.Close()
                            Application.ExitThread()
                        End Sub)
        Catch ex As Exception
        End Try
        mThread.Join(5000)
    End Sub

    ''' <summary>Runs a program of this machine (pdftotext, openssl, …) and returns what it printed.</summary>
    Public Shared Function gFunExecutaProcesso(ByVal vPrograma As String, ByVal vArgs As String) As String
        Using lcProc As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(vPrograma, vArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim lcSaida As String = lcProc.StandardOutput.ReadToEnd()
            lcProc.StandardError.ReadToEnd()
            lcProc.WaitForExit()
            Return lcSaida
        End Using
    End Function

    ''' <summary>
    ''' A key pressed on the keyboard: under Mono it reaches the program as WM_KEYDOWN/WM_KEYUP in the
    ''' queue of the window with the focus; the message loop runs the form's dialog keys and the
    ''' control's KeyDown and makes the WM_CHAR that types the letter. Posted to that queue here
    ''' (XplatUI.PostMessage), then the loop runs until they are done.
    ''' </summary>
    Public Sub gSubTecla(ByVal vControle As Control, ByVal vTecla As Keys)
        Dim lcXplat As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim lcMsg As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
        Dim lcPost As Reflection.MethodInfo = lcXplat.GetMethod("PostMessage", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(IntPtr), lcMsg, GetType(IntPtr), GetType(IntPtr)}, Nothing)

        gSubExecuta(Sub()
                        lcPost.Invoke(Nothing, {vControle.Handle, [Enum].ToObject(lcMsg, &H100), New IntPtr(vTecla), New IntPtr(1)})
                        lcPost.Invoke(Nothing, {vControle.Handle, [Enum].ToObject(lcMsg, &H101), New IntPtr(vTecla), New IntPtr(&HC0000001L)})
                        Application.DoEvents()
                    End Sub)
    End Sub

End Class
