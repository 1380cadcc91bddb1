Imports System.Windows.Forms

Module modPrjEstoqueNFe
    ''' <summary>
    ''' Looks up vChave under the path subkey, then under the root SMSNFe key, then falls back to
    ''' vDefault, copying any fallback value into the subkey.
    ''' </summary>
    Function gFunPegaRegistro(vChave As String, vDefault As String, Optional vSeqEmp As Integer = 1) As String
        Dim t As String, vPath As String
        vPath = gFunGetPath(System.Environment.CurrentDirectory)
        ' For example, vSeqEmp 2 gives the subkey "<path>\002"; 1 or less uses the path unchanged.
        If vSeqEmp > 1 Then
            Dim vSeqEmpStr As String = ""
            vSeqEmpStr = Format(vSeqEmp, "000")
            vPath = vPath & "\" & vSeqEmpStr
        End If

        t = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SMSNFe\" & vPath, vChave, "")

        If t = "" Then
            t = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SMSNFe", vChave, "")
            If t = "" Then
                t = vDefault
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SMSNFe", vChave, "")
            End If
            ' Caches the fallback so later reads succeed on the first lookup.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SMSNFe\" & vPath, vChave, t)
        End If
        Return t
    End Function

End Module
