Option Compare Text

Partial Public Class modEnvia

    Private mbErrCen As Boolean
    Private msErroStrCen As String
    Private mnSeqRegImp As Integer
    Private mnSeqOrdImp As String
    Private msDescComp As String
    Private mnQtdPag As Integer
    Private mnIndPag As Integer
    Private mnTemCCe As Boolean
    Private mnFlaImpCCe As Boolean
    Private mnSeqEvento As Integer

    ''' <summary>
    ''' Closes the shared gDbSys connection once printing ends, matching the open done at print
    ''' start.
    ''' </summary>
    Public Sub mSubEndPrintDanfe(sender As Object, e As System.Drawing.Printing.PrintEventArgs)
        '-----------------------------------------------
        gDbSys.Close()
        '-----------------------------------------------
    End Sub
    ''' <summary>
    ''' Warnings set the same failure flag as errors, so any schema remark fails validation.
    ''' msErroStrCen keeps only the latest message, which gFunTransmiteCCe appends to its validation
    ''' error text.
    ''' </summary>
    Private Sub ValidationEventHandler(sender As Object, e As System.Xml.Schema.ValidationEventArgs)

        Select Case e.Severity
            Case System.Xml.Schema.XmlSeverityType.Error
                mbErrCen = True
                msErroStrCen = String.Format("Error: {0}", e.Message)
            Case System.Xml.Schema.XmlSeverityType.Warning
                mbErrCen = True
                msErroStrCen = String.Format("Warning: {0}", e.Message)
        End Select

    End Sub
    ''' <summary>
    ''' Weights run 4, 3, 2, then 9 down to 2 and repeat. For "12": 4*1 + 3*2 = 10, and 10 Mod 11 =
    ''' 10, so the digit is 11 - 10 = 1. A non-digit character adds 0 because Val returns 0.
    ''' </summary>
    Function mFunDigVerMod11(ByVal vTexto As String) As String
        '--------------------------------------
        'MODULO 11 BASE 4/9
        'Utilizado para calculo do CD e Referencia
        '--------------------------------------
        Dim lFator As Integer = 4
        Dim lTotal As Integer = 0
        Dim i As Integer
        Dim lResto As Integer
        Dim lD11 As Integer
        '--- calculo digito verificador
        For i = 1 To Len(vTexto)
            lTotal = lTotal + (lFator * Val(Mid(vTexto, i, 1)))
            lFator = lFator - 1
            If lFator = 1 Then lFator = 9
        Next
        lResto = lTotal Mod 11
        ' Remainders 0 and 1 would give 11 or 10, which are not single digits, so both map to 0.
        If lResto = 0 Or lResto = 1 Then
            lD11 = 0
        Else
            lD11 = 11 - lResto
        End If
        '----------------------
        mFunDigVerMod11 = Format$(lD11, "0")
    End Function
    ''' <summary>
    ''' Any vAmb other than "2", including an empty one, is reported as production.
    ''' </summary>
    Public Function gFunMsgErro(ByVal vErro As String, ByVal vAmb As String, ByVal vVersao As String) As String
        Dim s As String = ""

        If vAmb = "2" Then
            s = s & "Ambiente de Homologação" & vbCrLf
        Else
            s = s & "Ambiente de Produção" & vbCrLf
        End If

        s = s & "Versão:" & vVersao & vbCrLf
        s = s & vErro

        Return s

    End Function
    ''' <summary>
    ''' Returns the text before the first "/" found at position 6 or later, so "1234-5678/9999"
    ''' gives "1234-5678". Slashes in the first five positions are ignored, and with no slash the
    ''' input comes back unchanged.
    ''' </summary>
    Public Function gFunRetorna1Fone(ByVal rsValor As String) As String
        Dim i As Integer

        gFunRetorna1Fone = rsValor

        For i = 6 To Len(rsValor)
            If Mid(rsValor, i, 1) = "/" Then
                gFunRetorna1Fone = Mid(rsValor, 1, i - 1)
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' vDC is late-bound, so a missing PDF component shows up only as a runtime error. Resume Next
    ''' turns that error into the install message below instead of an exception.
    ''' </summary>
    Public Function mSubIniciaPDF(vDC As Object, vPath As String, vFileName As String, ByRef vPrint As Printing.PrintDocument) As Boolean

        On Error Resume Next

        Dim nErr As Integer

        nErr = vDC.StartPrinting()

        If Err.Number <> 0 Then
            MsgBox("Precisa ser instalado o programa ""NEEVIA Doc Creator"" para a geração do arquivo PDF ")
            Return False
        End If

        ' A nonzero return code from StartPrinting is treated as failure, separately from a thrown
        ' error.
        If nErr Then
            MsgBox("Error while calling StartPrinting method!!! " & Trim(nErr))
            Return False
        End If

        ' The print document is redirected to the printer the component creates, and its output
        ' goes to vPath\vFileName as PDF.
        vPrint.PrinterSettings.PrinterName = vDC.NewPrinterName
        vDC.PaperSize = 9
        vDC.DocumentOutputFormat = "PDF"
        vDC.DocumentOutputName = vFileName
        vDC.DocumentOutputPath = vPath

        Return True

    End Function
    ''' <summary>
    ''' Leaves gDbSys open for the print run, and mSubEndPrintDanfe_PDF closes it. If no row matches
    ''' mnSeqRegImp, gParImpRasc keeps its earlier value.
    ''' </summary>
    Public Sub mSubBeginPrintDanfe_PDF()
        '-----------------------------------------------
        Dim lRs As SqlClient.SqlDataReader = Nothing
        Dim lSQL As String = ""
        '-----------------------------------------------
        gSubAbreDatabase()
        '-----------------------------------------------
        lSQL = ""
        lSQL = lSQL & "SELECT "
        lSQL = lSQL & "   A.StatusNFE  "
        lSQL = lSQL & "FROM "
        lSQL = lSQL & "   StMovNotaVda A "
        lSQL = lSQL & "WHERE "
        lSQL = lSQL & "   A.SeqReg = " & Trim(mnSeqRegImp) & " "
        '-----------------------------------------------

        If gSubOpenDynaset(gDbSys, lSQL, lRs) Then
            If lRs.Read Then
                ' A StatusNFE of 0 to 4 sets the flag, and 5 or higher clears it.
                If gFunMostra(lRs, "StatusNFE", 0) < 5 Then
                    gParImpRasc = True
                Else
                    gParImpRasc = False
                End If
            End If
            lRs.Close()
        End If

        gParNfeDecVlrUnit = gFunPegaParametro("gParNfeDecVlrUnit", "2")
        gParNfeDecICMS = gFunPegaParametro("gParNfeDecICMS", "0")
        gParNfeImpDadAdic = gFunPegaParametro("gParNfeImpDadAdic", "1")

        ' Per-document print state is reset here so that values from an earlier print do not carry
        ' over.
        mnSeqOrdImp = "0"
        msDescComp = ""
        mnQtdPag = 0
        mnIndPag = 0
        mnTemCCe = False
        mnFlaImpCCe = False
        mnSeqEvento = 0

    End Sub
    Public Sub mSubEndPrintDanfe_PDF()
        '-----------------------------------------------
        gDbSys.Close()
        '-----------------------------------------------
    End Sub
End Class
