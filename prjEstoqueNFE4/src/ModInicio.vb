Option Strict Off
Option Explicit On

''' <summary>
''' What the start of the program uses (frmMainNFE.frmMain_Load, frmUSULogin, gFunAbreFechaBase):
''' version strings, month names, machine name, the settings section of a folder, the INI file
''' functions (kernel32 GetPrivateProfileString/WritePrivateProfileString), the online log and the
''' licence key reader.
''' </summary>
Module ModInicio

    ''' <summary>Program version as shown and logged, e.g. "1.00.0000".</summary>
    Public gsVersionExt As String = Format(My.Application.Info.Version.Major) & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Build, "0000")
    ''' <summary>Program version sent as the NF-e verProc, e.g. "1.0.0.0".</summary>
    Public gVersaoApp As String = My.Application.Info.Version.ToString

    Public gMesExt(12) As String

    Public Function gFunGetCurrentMachineName() As String
        Return System.Environment.MachineName
    End Function

    ''' <summary>
    ''' The settings/registry section of a folder; the library's rule, so the program and the library
    ''' read the same keys.
    ''' </summary>
    Public Function gFunGetPath(ByVal vPath As String) As String
        Return NorreRen.modGL.gFunGetPath(vPath)
    End Function

    ''' <summary>
    ''' Reads Key in [Section] of an INI file into lpReturnedString (the value, a null character,
    ''' then the rest of the buffer) and returns the length of the value; a missing key gives
    ''' lpDefault. Section and key names are compared without case; quotes around the value go.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim vValor As String = RTrim(lpDefault & "")
        Dim vNaSecao As Boolean = False
        Dim vLinha As String

        Try
            If IO.File.Exists(lpFileName) Then
                For Each vLinha In IO.File.ReadAllLines(lpFileName)
                    vLinha = Trim(vLinha)
                    If Left(vLinha, 1) = "[" Then
                        vNaSecao = (String.Compare(vLinha, "[" & lpAppName & "]", True) = 0)
                    ElseIf vNaSecao AndAlso InStr(vLinha, "=") > 0 AndAlso String.Compare(Trim(Left(vLinha, InStr(vLinha, "=") - 1)), lpKeyName, True) = 0 Then
                        vValor = Trim(Mid(vLinha, InStr(vLinha, "=") + 1))
                        If Len(vValor) > 1 And Left(vValor, 1) = """" And Right(vValor, 1) = """" Then vValor = Mid(vValor, 2, Len(vValor) - 2)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

        If nSize < 1 Then Return 0
        If Len(vValor) > nSize - 1 Then vValor = Left(vValor, nSize - 1)
        lpReturnedString = vValor & vbNullChar & Mid(lpReturnedString & "", Len(vValor) + 2)
        Return Len(vValor)
    End Function

    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Return NorreRen.modGL.WritePrivateProfileString(lpAppName, lpKeyName, lpString, lpFileName)
    End Function

    ''' <summary>
    ''' Sends a line to the online log of the licence service (validaempresa.gravalog) without
    ''' waiting; a service that can't be reached is ignored.
    ''' </summary>
    Public Sub gWebGravaLog(ByVal vLog As String)
        Try
            Dim ws As New br.com.sydevik.www2.validaempresa
            ws.gravalogAsync(gMacAddress & "", gCNPJ & "", vLog, My.Application.Info.AssemblyName & " " & gsVersionExt, gMachineName & "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The product's cipher for its licence keys (key gWordCrypt) is not part of these sources, so
    ''' nothing is decoded: the result is empty, gFunGetTrataSerial rejects every key and the licence
    ''' check keeps the program in its limited mode.
    ''' </summary>
    Public Function Decrypt(ByVal vTexto As String, ByVal vChave As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' The encoding twin of Decrypt (gFunGeraSenhaDia); the cipher is not part of these sources, so
    ''' it gives no text.
    ''' </summary>
    Public Function Crypt(ByVal vTexto As String, ByVal vChave As String) As String
        Return ""
    End Function

End Module
