' Gives the COM-visible class its housekeeping and helper routines: pruning old files under three
' configured base folders and archiving older ones into monthly ZIPs, signing two concatenated
' identifiers with a PFX certificate key, and opening a parameter dialog. mSubLimpaDiretorio
' drives mSubApagaArquivos and mSubZipApagaArquivos. It and mSubCriaParametros share state through
' gnSeqEmp, which they set first. Option Compare Text makes every string comparison here
' case-insensitive, including the yyyyMM and empty-string tests.
Option Compare Text

Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

''' <summary>
''' Classe principal (que tambem e a DLL) que tem as funcoes para comunicacao com
''' os webservices
''' </summary>
<ComClass(modEnvia.ClassId, modEnvia.InterfaceId, modEnvia.EventsId)> _
Partial Public Class modEnvia

#Region "COM GUIDs"
    ''' <summary>
    ''' These three GUIDs feed the ComClass attribute and fix the COM identity of the class,
    ''' interface and events; changing any of them makes earlier registrations and COM clients stop
    ''' matching.
    ''' </summary>
    Public Const ClassId As String = "6352C7CF-2443-4C65-A5F6-309FBB9E13D9"
    Public Const InterfaceId As String = "8009C232-6D92-45B3-954B-2CA320EDD699"
    Public Const EventsId As String = "0919E35B-EE36-480D-BA2C-30457505A8D5"
#End Region

    Dim mnSeqCCeImp As Integer

    Dim vStrComb As String
    Dim mnFlaSN As Boolean
    Dim mnFlaCreSN As Boolean
    Public gsCNPJ_Soft As String = "11222333000181"

    Private mCOD_SESSAO_ENV As String

    Private mnSAT_STATUS As Integer

    ''' <summary>
    ''' Builds vStrComb as one string of four-digit codes, each preceded by a dot, so the result
    ''' starts with a dot and reads like ".1652.1653...". The order of the appends is the order in
    ''' the string.
    ''' </summary>
    Sub New()
        vStrComb = ""
        vStrComb = vStrComb + ".1652"
        vStrComb = vStrComb + ".1653"
        vStrComb = vStrComb + ".1658"
        vStrComb = vStrComb + ".1659"
        vStrComb = vStrComb + ".1660"
        vStrComb = vStrComb + ".1661"
        vStrComb = vStrComb + ".1662"
        vStrComb = vStrComb + ".1663"
        vStrComb = vStrComb + ".1664"
        vStrComb = vStrComb + ".2651"
        vStrComb = vStrComb + ".2652"
        vStrComb = vStrComb + ".2653"
        vStrComb = vStrComb + ".2658"
        vStrComb = vStrComb + ".2659"
        vStrComb = vStrComb + ".2660"
        vStrComb = vStrComb + ".2661"
        vStrComb = vStrComb + ".2662"
        vStrComb = vStrComb + ".2663"
        vStrComb = vStrComb + ".2664"
        vStrComb = vStrComb + ".3651"
        vStrComb = vStrComb + ".3652"
        vStrComb = vStrComb + ".3653"
        vStrComb = vStrComb + ".5651"
        vStrComb = vStrComb + ".5652"
        vStrComb = vStrComb + ".5653"
        vStrComb = vStrComb + ".5654"
        vStrComb = vStrComb + ".5655"
        vStrComb = vStrComb + ".5656"
        vStrComb = vStrComb + ".5657"
        vStrComb = vStrComb + ".5658"
        vStrComb = vStrComb + ".5659"
        vStrComb = vStrComb + ".5660"
        vStrComb = vStrComb + ".5661"
        vStrComb = vStrComb + ".5662"
        vStrComb = vStrComb + ".5663"
        vStrComb = vStrComb + ".5664"
        vStrComb = vStrComb + ".5665"
        vStrComb = vStrComb + ".5666"
        vStrComb = vStrComb + ".5667"
        vStrComb = vStrComb + ".6651"
        vStrComb = vStrComb + ".6652"
        vStrComb = vStrComb + ".6653"
        vStrComb = vStrComb + ".6654"
        vStrComb = vStrComb + ".6655"
        vStrComb = vStrComb + ".6656"
        vStrComb = vStrComb + ".6657"
        vStrComb = vStrComb + ".6658"
        vStrComb = vStrComb + ".6659"
        vStrComb = vStrComb + ".6660"
        vStrComb = vStrComb + ".6661"
        vStrComb = vStrComb + ".6662"
        vStrComb = vStrComb + ".6663"
        vStrComb = vStrComb + ".6664"
        vStrComb = vStrComb + ".6665"
        vStrComb = vStrComb + ".6666"
        vStrComb = vStrComb + ".6667"
        vStrComb = vStrComb + ".7651"
        vStrComb = vStrComb + ".7654"
        vStrComb = vStrComb + ".7667"

    End Sub

    ''' <summary>
    ''' A non-zero vSeqEmp_loja takes priority over vSeqEmp when setting gnSeqEmp, and the first
    ''' base path is looked up with that index. The second and third lookups always use index 1.
    ''' </summary>
    Sub mSubLimpaDiretorio(ByVal vFlaZIPXML As Boolean, Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0)

        If vSeqEmp_loja = 0 Then gnSeqEmp = vSeqEmp Else gnSeqEmp = vSeqEmp_loja

        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)

        'TEMP
        mSubApagaArquivos(vPath & "\Temporario", DateAdd(DateInterval.Day, -3, Now))

        'XML Gerados
        mSubApagaArquivos(vPath & "\Gerados", DateAdd(DateInterval.Day, -3, Now))

        ' The cutoff is the first day of the month two months back. A run on any day of month 5
        ' gives day 1 of month 3, so files from month 3 onward stay unzipped.
        If vFlaZIPXML Then
            Dim vDataZip As Date = DateAdd(DateInterval.Month, -2, Now)
            vDataZip = New Date(vDataZip.Year, vDataZip.Month, 1)
            mSubZipApagaArquivos(vPath & "\Autorizados", vDataZip, "*.xml", "AUTORIZADOS_")
            mSubZipApagaArquivos(vPath & "\PDF", vDataZip, "*.PDF", "PDF_")
        End If

        '========================================================================
        '========================================================================
        vPath = gFunPegaRegistro("NFCe_Path", "C:\SyroLix", 1)

        'TEMP
        mSubApagaArquivos(vPath & "\Temporario", DateAdd(DateInterval.Day, -3, Now))

        'XML Gerados
        mSubApagaArquivos(vPath & "\Gerados", DateAdd(DateInterval.Day, -3, Now))

        ' The second base folder archives only XML files; no PDF archive is made here.
        If vFlaZIPXML Then
            Dim vDataZip As Date = DateAdd(DateInterval.Month, -2, Now)
            vDataZip = New Date(vDataZip.Year, vDataZip.Month, 1)
            mSubZipApagaArquivos(vPath & "\Autorizados", vDataZip, "*.xml", "AUTORIZADOS_")
        End If

        '========================================================================
        '========================================================================
        vPath = gFunPegaRegistro_SAT("Path", "C:\BravaTor", 1)

        'TEMP
        mSubApagaArquivos(vPath & "\Temporario", DateAdd(DateInterval.Day, -3, Now))

        'XML Gerados
        mSubApagaArquivos(vPath & "\Gerados", DateAdd(DateInterval.Day, -3, Now))

        ' Only the third base folder has a RESP subfolder, and its files are kept for 15 days
        ' instead of 3.
        mSubApagaArquivos(vPath & "\RESP", DateAdd(DateInterval.Day, -15, Now))

        If vFlaZIPXML Then
            Dim vDataZip As Date = DateAdd(DateInterval.Month, -2, Now)
            vDataZip = New Date(vDataZip.Year, vDataZip.Month, 1)
            mSubZipApagaArquivos(vPath & "\Autorizados", vDataZip, "*.xml", "AUTORIZADOS_")
        End If


    End Sub

    ''' <summary>
    ''' Deletes each file whose creation time is before vDate. A missing folder is a no-op. A file
    ''' that cannot be deleted, for example because it is locked, is skipped silently and the loop
    ''' goes on.
    ''' </summary>
    Sub mSubApagaArquivos(ByVal vPath As String, ByVal vDate As Date)

        If IO.Directory.Exists(vPath) Then
            Dim dirInfo As New IO.DirectoryInfo(vPath)
            Dim files = From f In dirInfo.EnumerateFiles Order By f.CreationTime
            For Each fich In files
                If fich.CreationTime < vDate Then
                    Try
                        Kill(vPath & "\" & fich.Name)
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Groups matching files older than vDate by creation year and month into one ZIP per month,
    ''' named vFileZip &amp; yyyyMM &amp; ".ZIP", then deletes the zipped originals. Sorting by
    ''' creation time keeps each month's files contiguous, so a change in yyyyMM means the previous
    ''' month's group is complete.
    ''' </summary>
    Sub mSubZipApagaArquivos(ByVal vPath As String, ByVal vDate As Date, ByVal vFilter As String, ByVal vFileZip As String)
        If IO.Directory.Exists(vPath) Then
            Dim dirInfo As New IO.DirectoryInfo(vPath)
            Dim files = From f In dirInfo.EnumerateFiles(vFilter) Order By f.CreationTime
            Dim vDataZip As String = ""
            ' vFiles always keeps one empty trailing slot: after two files its bounds are 0 to 2,
            ' with entries 0 and 1 filled. This is why the delete loops stop at UBound - 1.
            Dim vFiles(0) As String
            Dim vZip As Ionic.Zip.ZipFile
            For Each fich In files
                If fich.CreationTime < vDate Then
                    If Format(fich.CreationTime, "yyyyMM") <> vDataZip Then
                        ' The originals are deleted only after Save succeeds, inside the same Try.
                        ' A failed save leaves every file of that month in place, and a failed
                        ' Kill stops the deletes that would follow it.
                        If vDataZip <> "" Then
                            Try
                                vZip.Save(vPath & "\" & vFileZip & vDataZip & ".ZIP")
                                For nCont As Integer = 0 To UBound(vFiles) - 1
                                    If vFiles(nCont) <> "" Then
                                        Kill(vFiles(nCont))
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                            ReDim vFiles(0)
                        End If
                        ' vZip is created on the first qualifying file, so it is never used while
                        ' vDataZip is still empty.
                        vZip = New Ionic.Zip.ZipFile
                        vDataZip = Format(fich.CreationTime, "yyyyMM")
                    End If
                    vZip.AddFile(vPath & "\" & fich.Name)
                    ReDim Preserve vFiles(UBound(vFiles) + 1)
                    vFiles(UBound(vFiles) - 1) = vPath & "\" & fich.Name
                End If
            Next
            ' The last month's group has no following month to trigger its save, so it is saved
            ' here after the loop.
            If vDataZip <> "" Then
                Try
                    vZip.Save(vPath & "\" & vFileZip & vDataZip & ".ZIP")
                    For nCont As Integer = 0 To UBound(vFiles) - 1
                        If vFiles(nCont) <> "" Then
                            Kill(vFiles(nCont))
                        End If
                    Next
                Catch ex As Exception
                End Try
                ReDim vFiles(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the Base64 RSA SHA-256 signature of the UTF-8 bytes of vCodCnpjDesenv followed by
    ''' vCodCnpjCli, or "" on any failure in the signing block.
    ''' </summary>
    Function mSubAssinaECF(ByVal vCodCnpjDesenv As String, ByVal vCodCnpjCli As String, ByVal vArqPFX As String, ByVal vSenhaCert As String) As String

        Dim vTexto As String = vCodCnpjDesenv & vCodCnpjCli
        Dim vRSAKey As RSACryptoServiceProvider = Nothing ' Have to define this here
        Try
            ' The Exportable flag is required so that ExportParameters(True) can read the private
            ' key later. If loading or casting the key fails, a message box is shown and vRSAKey
            ' stays Nothing.
            Dim vX509 As New System.Security.Cryptography.X509Certificates.X509Certificate2(vArqPFX, vSenhaCert, X509KeyStorageFlags.Exportable)
            vRSAKey = vX509.PrivateKey
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The key parameters are copied into a fresh provider that does the signing. A Nothing
        ' vRSAKey makes ExportParameters throw, which lands in the Catch below and returns "".
        Dim vRSA2 As New RSACryptoServiceProvider
        Try
            Dim vRsaParameters As New RSAParameters
            vRsaParameters = vRSAKey.ExportParameters(True)
            vRSA2.ImportParameters(vRsaParameters)
            Dim ByteSourceText() As Byte = System.Text.Encoding.UTF8.GetBytes(vTexto)
            Dim ByteHash() As Byte = vRSA2.SignData(ByteSourceText, "SHA256")
            Dim vVerifica As Boolean = vRSA2.VerifyData(ByteSourceText, "SHA256", ByteHash)
            Return Convert.ToBase64String(ByteHash)
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' gnSeqEmp is set before the dialog opens, so code that reads it while the dialog runs sees
    ''' this index. Using disposes the form after ShowDialog returns.
    ''' </summary>
    Sub mSubCriaParametros(Optional ByVal vSeqEmp As Integer = 1, Optional ByVal vSeqEmp_loja As Integer = 0)

        If vSeqEmp_loja = 0 Then gnSeqEmp = vSeqEmp Else gnSeqEmp = vSeqEmp_loja

        Using newParam As New frmParametro
            newParam.ShowDialog()
        End Using

    End Sub

End Class
