Imports System.IO

Partial Friend Class ImpFiscal

    ''' <summary>
    ''' Alignment for modEnvia.gFunFormataCampoImp: tpDireita fills with blanks on the right (text
    ''' aligned left), tpEsquerda fills on the left (numbers aligned right).
    ''' </summary>
    Public Enum cTipoImp
        tpDireita = 1
        tpEsquerda = 2
    End Enum

    Private Declare Unicode Function CreateFileW Lib "kernel32" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr

    ''' <summary>
    ''' Win32 CreateFile: a handle for writing to a port or share ("\\servidor\impressora"), or -1
    ''' (INVALID_HANDLE_VALUE) on failure. Outside Windows kernel32 does not exist: the name is
    ''' opened as a file ("\" read as "/"), created or truncated for dwCreationDisposition 2
    ''' (CREATE_ALWAYS), and the handle is handed over to the caller, who closes it.
    ''' </summary>
    Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As IntPtr
        If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Return CreateFileW(lpFileName, dwDesiredAccess, dwShareMode, IntPtr.Zero, dwCreationDisposition, dwFlagsAndAttributes, IntPtr.Zero)
        End If

        Try
            Dim vModo As FileMode = IIf(dwCreationDisposition = 2, FileMode.Create, FileMode.OpenOrCreate)
            Dim vArq As New FileStream(Replace(lpFileName, "\", "/"), vModo, FileAccess.Write, FileShare.ReadWrite)
            Dim vHandle As IntPtr = vArq.SafeFileHandle.DangerousGetHandle()
            ' The stream gives up the handle without closing it; the caller's SafeFileHandle owns it.
            vArq.SafeFileHandle.SetHandleAsInvalid()
            GC.SuppressFinalize(vArq)
            Return vHandle
        Catch ex As Exception
            Return New IntPtr(-1)
        End Try
    End Function

End Class
