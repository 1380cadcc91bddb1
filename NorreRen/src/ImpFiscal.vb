' Sends receipt output to one of two raw-command printer dialects or to a VB6 Printer page, chosen
' by the shared ModImpressora value. Inicia opens the target and hands it back through the ByRef
' vPRT, and every other method then writes bytes or draws on that same object through late
' binding. Modes 1 and 2 send escape sequences through Write, while any other mode uses Print,
' PaintPicture and font properties. Inicia must run first and Finaliza last, because the file
' stream and handle live in shared fields and belong to a single open session.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Gma
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility

Friend Class ImpFiscal

    ''' <summary>
    ''' The first entry point is loaded from a full System32 path; the other two are resolved by
    ''' name through the normal DLL search.
    ''' </summary>
    Public Declare Unicode Function ConfiguraModeloImpressora Lib "C:\Windows\System32\mp2032.dll" (ByVal modelo As Integer) As Integer

    Public Declare Function IniciaPorta Lib "MP2032.dll" Alias "IniciaPorta" (ByVal porta As String) As Integer

    Public Declare Function FechaPorta Lib "MP2032.dll" Alias "FechaPorta" () As Integer

    ''' <summary>
    ''' When set, Inicia opens vCom as a file handle wrapped in a FileStream instead of as a serial
    ''' port, and Finaliza closes that handle chain.
    ''' </summary>
    Public Shared vFlaDirect As Boolean
    ''' <summary>
    ''' Values 1 and 2 select the two escape-sequence dialects; other values take the Printer
    ''' drawing branches, though Finaliza only ends the document for 3.
    ''' </summary>
    Public Shared ModImpressora As Integer
    Private Shared FS As FileStream
    Private Shared sfh As SafeFileHandle
    Private Shared fh As IntPtr

    Private Shared vNumArq As Integer
    ''' <summary>
    ''' Records the last Alinha choice (0 left, 1 centre, 2 right); only the Printer branch of
    ''' ImprimeTexto reads it.
    ''' </summary>
    Private Shared FlaAlign As Integer = 0
    Private Shared MargEsq As Decimal = 0.5D

    Public Shared Sub ImprimeQRCode(ByRef vPRT As Object, ByVal vQRCode As String)

        Dim vSeq As String
        Dim vTamanho As Integer
        Dim vPH As Integer
        Dim vPL As Integer

        ' The payload is padded with spaces to exactly 509 characters, so the length field is
        ' always 512: pL 0, pH 2. A payload longer than 509 makes the pad count negative, and the
        ' String constructor rejects that with an exception.
        If ModImpressora = 2 Then
            vQRCode &= New String(" ", 509 - Len(vQRCode))
            vTamanho = Len(vQRCode) + 3
            ' The length is split into a low byte and a high byte, so the byte count is pL + 256 *
            ' pH.
            vPH = Int(vTamanho / 256)
            vPL = vTamanho Mod 256

            vSeq = ""
            vSeq &= Chr(&H1D) & Chr(&H28) & Chr(&H6B) & Chr(&H4) & Chr(&H0) & Chr(&H31) & Chr(&H41) & Chr(&H32) & Chr(&H0)
            vSeq &= ""
            vSeq &= Chr(&H1D) & Chr(&H28) & Chr(&H6B) & Chr(&H3) & Chr(&H0) & Chr(&H31) & Chr(&H45) & Chr(&H31)
            ' The data block's length prefix counts the payload plus the three bytes that follow
            ' the prefix.
            vSeq &= Chr(&H1D) & Chr(&H28) & Chr(&H6B) & Chr(vPL) & Chr(vPH) & Chr(&H31) & Chr(&H50) & Chr(&H30) & vQRCode
            vSeq &= Chr(&H1D) & Chr(&H28) & Chr(&H6B) & Chr(&H3) & Chr(&H0) & Chr(&H31) & Chr(&H51) & Chr(&H30)
            vSeq &= Chr(&HA)
            vPRT.Write(vSeq)

        ElseIf ModImpressora = 1 Then
            vTamanho = Len(vQRCode)
            vPH = Int(vTamanho / 256)
            vPL = vTamanho Mod 256

            ' Payloads over 256 characters are padded to the next multiple of 256, so pL becomes
            ' 0. For example, 300 characters gives vPH 1, is padded to 512, and ends with pH 2 and
            ' pL 0. Exactly 256 is left unpadded, giving pH 1 and pL 0.
            If Len(vQRCode) > 256 Then
                vQRCode &= New String(" ", (vPH + 1) * 256 - Len(vQRCode))
                vTamanho = Len(vQRCode)
                vPH = Int(vTamanho / 256)
                vPL = vTamanho Mod 256
            End If

            vSeq = ""
            vSeq &= Chr(&H1B) & Chr(&H61) & Chr(&H1)
            vSeq &= Chr(&H1D) & Chr(&H6B) & Chr(&H51)
            vSeq &= Chr(&H0)
            vSeq &= Chr(&H8)
            vSeq &= Chr(&HA)
            vSeq &= Chr(&H1)
            vSeq &= Chr(vPL)
            vSeq &= Chr(vPH)
            vSeq &= vQRCode
            vPRT.Write(vSeq)

        Else

            ' Without a raw QR command, the code is encoded locally at correction level L and
            ' rendered one pixel per module.
            Dim vQRC As New Gma.QrCodeNet.Encoding.QrEncoder(Gma.QrCodeNet.Encoding.ErrorCorrectionLevel.L)
            Dim vQR As Gma.QrCodeNet.Encoding.QrCode
            Dim newBitmap As Bitmap
            Dim x As Integer
            Dim y As Integer

            vQR = vQRC.Encode(vQRCode)

            newBitmap = New Bitmap(vQR.Matrix.Width, vQR.Matrix.Height)
            For x = 0 To vQR.Matrix.Width - 1
                For y = 0 To vQR.Matrix.Height - 1
                    If vQR.Matrix(x, y) = True Then
                        newBitmap.SetPixel(x, y, Color.Black)
                    Else
                        newBitmap.SetPixel(x, y, Color.White)
                    End If
                Next y
            Next x

            ' The image is scaled to a 3 by 3 area at horizontal offset 2.2, in the units set by
            ' ScaleMode in Inicia. CurrentY then moves past the image plus its 0.2 top gap.
            vPRT.PaintPicture(newBitmap, 2.2, vPRT.CurrentY + 0.2, 3, 3)
            vPRT.CurrentY = vPRT.CurrentY + 3.2
        End If
    End Sub

    Public Shared Sub Inicia(ByRef vPRT As Object, ByVal vCom As String)

        Dim vSeq As String

        ' vPRT is replaced here, so the caller's variable ends up holding a StreamWriter, a
        ' SerialPort or a VB6 Printer, depending on the mode.
        If ModImpressora = 1 Or ModImpressora = 2 Then
            If vFlaDirect Then
                vNumArq = FreeFile()
                fh = CType(CreateFile(vCom, &H40000000, 0, 0, 2, 0, 0), IntPtr)
                ' The SafeFileHandle owns the raw handle, and Finaliza closes it after the stream.
                sfh = New SafeFileHandle(fh, True)
                FS = New FileStream(sfh, FileAccess.Write)
                FS.Flush()
                ' Code page 1252 maps each Chr value below 256 to one byte, which keeps the
                ' control bytes in the command strings intact on the wire.
                vPRT = New StreamWriter(FS, Encoding.GetEncoding(1252))
            Else
                ' The port runs at 115200 baud with RTS handshaking. A blocked write fails after 5
                ' seconds.
                vPRT = My.Computer.Ports.OpenSerialPort(vCom, 115200)
                vPRT.Encoding = Encoding.GetEncoding(1252)
                vPRT.Handshake = Handshake.RequestToSend
                vPRT.WriteTimeout = 5000
                vPRT.ReadTimeout = 10000
            End If

            vSeq = ""

            ' Every raw-mode session starts with this two-byte sequence before any other output.
            vSeq &= Chr(27) & Chr(64)

            If ModImpressora = 2 Then
            End If

            vPRT.Write(vSeq)
        Else
            vPRT = New VB6.Printer
            vPRT.ScaleMode = 7
            vPRT.FontBold = False
            vPRT.FontName = "Courier New"
            vPRT.FontSize = 8.25
            ' Resets the alignment so centring from an earlier job does not carry into a new
            ' Printer page.
            FlaAlign = 0
        End If

    End Sub

    Public Shared Sub Finaliza(ByRef vPRT As Object)
        If ModImpressora = 1 Or ModImpressora = 2 Then
            ' The writer is flushed before closing, then the FileStream and finally the handle, so
            ' buffered bytes reach the device before the handle is released.
            If vFlaDirect Then
                FS.Flush()
                vPRT.Close()
                FS.Close()
                sfh.Close()
            Else
                vPRT.Dispose()
                vPRT.Close()
            End If
        ElseIf ModImpressora = 3 Then
            vPRT.EndDoc()
        End If
    End Sub

    Public Shared Sub ImprimeBarCode(ByRef vPRT As Object, ByVal vBarCode As String)
        Dim vSeq As String
        Dim vPH As String
        Dim vPL As String

        If ModImpressora = 2 Then
            ' The data is split into its first 22 characters and the rest, and each part is
            ' printed as a separate barcode. Each length byte counts the part plus the two prefix
            ' bytes, so a 44-character value yields two parts with length byte 24.
            vPH = Mid$(vBarCode, 1, 22)
            vPL = Mid$(vBarCode, 23)
            vSeq = ""
            vSeq &= Chr(&H1D) & Chr(&H48) & Chr(&H0)
            vSeq &= Chr(&H1D) & Chr(&H68) & Chr(&H32)
            vSeq &= Chr(&H1D) & Chr(&H77) & Chr(&H2)
            vSeq &= Chr(&H1D) & Chr(&H6B) & Chr(&H49) & Chr(Len(vPH) + 2) & Chr(&H7B) & Chr(&H43) & vPH
            vSeq &= Chr(&H1D) & Chr(&H6B) & Chr(&H49) & Chr(Len(vPL) + 2) & Chr(&H7B) & Chr(&H43) & vPL
            vPRT.Write(vSeq)
        ElseIf ModImpressora = 1 Then
            vSeq = ""
            vSeq &= Chr(&H1D) & Chr(&H48) & Chr(&H0)
            vSeq &= Chr(&H1D) & Chr(&H68) & Chr(&H64)
            vSeq &= Chr(&H1D) & Chr(&H77) & Chr(&H2)
            ' The length byte is the raw character count, so values longer than one byte can hold
            ' cannot be expressed.
            vSeq &= Chr(&H1D) & Chr(&H6B) & Chr(&H49) & Chr(Len(vBarCode)) & vBarCode
            vPRT.Write(vSeq)
        ElseIf ModImpressora = 3 Then
            Dim vPic As New PictureBox
            Dim vBtmp As New Bitmap(1, 1)
            vBtmp.SetPixel(0, 0, Color.White)
            vPic.Image = vBtmp
            Dim vBarcodeImg As New BarcodeLib.Barcode
            Dim vBarcodeTyp As New BarcodeLib.TYPE
            Dim vDimensaoCan As Rectangle
            vBarcodeTyp = BarcodeLib.TYPE.CODE128C
            ' The value is trimmed and drawn as Code 128 subset C at 280 by 30 pixels, and the
            ' PictureBox only holds the resulting image.
            vPic.Image = vBarcodeImg.Encode(vBarcodeTyp, vBarCode.Trim, Color.Black, Color.White, 280, 30)
            vPic.Width = vPic.Image.Width
            vPic.Height = vPic.Image.Height
            With vDimensaoCan
                .Height = vPic.Image.Height
                .Width = vPic.Image.Width
            End With
            vPRT.PaintPicture(vPic.Image, 0.3, vPRT.CurrentY + 0.2)
            vPRT.CurrentY = vPRT.CurrentY + 1
        End If
    End Sub

    Public Shared Sub ImprimeTexto(ByRef vPRT As Object, ByVal vTexto As String)
        Dim x As Integer
        Dim vSeq As String

        ' The text goes through gFunTiraAcento before either branch, so both raw and Printer
        ' output receive the same converted string.
        vTexto = gFunTiraAcento(vTexto)

        If ModImpressora = 1 Or ModImpressora = 2 Then

            ' In raw modes, alignment is handled by the printer itself after Alinha, so the text
            ' is written with only a line feed.
            vSeq = vTexto & Chr(&HA)
            vPRT.Write(vSeq)
        Else

            If FlaAlign = 1 Then
                ' Centring pads with spaces assuming 57 columns at FontSize 6 and 40 otherwise.
                ' The half-difference is converted to Integer with banker's rounding: 21
                ' characters at 40 columns gives 9.5, which becomes 10 spaces. Text at or over the
                ' width gets no padding.
                If vPRT.FontSize = 6 Then
                    x = (57 - Len(vTexto)) / 2
                    If x > 0 Then
                        vTexto = Space(x) & vTexto
                    Else
                        vTexto = vTexto
                    End If
                    vPRT.CurrentX = 0
                    vPRT.Print(vTexto)
                Else
                    x = (40 - Len(vTexto)) / 2
                    If x > 0 Then
                        vTexto = Space(x) & vTexto
                    Else
                        vTexto = vTexto
                    End If
                    vPRT.CurrentX = 0
                    vPRT.Print(vTexto)
                End If
            Else
                vPRT.CurrentX = 0
                vPRT.Print(vTexto)
            End If
        End If
    End Sub
    Public Shared Sub SelCharSet(ByRef vPRT As Object, ByVal vIndex As Integer)
        Dim vSeq As String
        If ModImpressora = 1 Or ModImpressora = 2 Then
            ' vIndex is sent as a single raw character after the two command bytes.
            vSeq &= Chr(&H1B) & Chr(&H4D) & Chr(vIndex)
            vPRT.Write(vSeq)
        End If
    End Sub
    Public Shared Sub ImprimeSeparador(ByRef vPRT As Object)
        Dim vSeq As String

        vSeq = ""

        ' Both raw dialects wrap 64 dashes in a switch into a smaller character mode and back, so
        ' following text returns to normal size.
        If ModImpressora = 2 Then
            vSeq &= Chr(&H1B) & Chr(&H21) & Chr(&H1)
            vSeq &= New String("-", 64) & Chr(&HA)
            vSeq &= Chr(&H1B) & Chr(&H21) & Chr(&H0)
            vPRT.Write(vSeq)
        ElseIf ModImpressora = 1 Then
            vSeq &= Chr(&H1B) & Chr(&HF)
            vSeq &= New String("-", 64) & Chr(&HA)
            vSeq &= Chr(&H1B) & Chr(&H50)
            vPRT.Write(vSeq)
        ElseIf ModImpressora = 3 Then
            vSeq &= New String("-", 64)
            vPRT.CurrentX = 0
            vPRT.Print(vSeq)

        End If
    End Sub

    Public Shared Sub PaperCut(ByRef vPRT As Object, ByVal vModo As Integer)
        Dim vSeq As String
        If ModImpressora = 2 Then
            vSeq = ""
            vSeq &= Chr(&HA)
            vSeq &= Chr(&HA)
            vSeq &= Chr(&HA)
            ' Three line feeds advance the paper before the cut command in this dialect.
            vSeq &= Chr(&H1D) & Chr(&H56) & Chr(&H0)
            vPRT.Write(vSeq)
        ElseIf ModImpressora = 1 Then
            vSeq = ""
            vSeq &= Chr(&HA)
            ' vModo 0 and 1 pick different command sequences; any other value sends only the line
            ' feed.
            If vModo = 0 Then
                vSeq &= Chr(&H1B) & Chr(&H69)
            ElseIf vModo = 1 Then
                vSeq &= Chr(&H1B) & Chr(&H6D)
            End If
            vPRT.Write(vSeq)
        Else
            ' The Printer branch only draws a line of 64 underscores and a blank line; the page
            ' stays open until Finaliza.
            vSeq = ""
            vSeq &= New String("_", 64)
            vPRT.CurrentX = 0
            vPRT.Print(vSeq)
            vPRT.Print("")
        End If
    End Sub

    Public Shared Sub ImprimeLogo(ByRef vPRT As Object)
        Dim vSeq As String
        If ModImpressora = 1 Or ModImpressora = 2 Then

            ' Dialect 2 writes an empty string, so only dialect 1 emits a logo command.
            If ModImpressora = 2 Then
                vSeq = ""
            Else
                vSeq = Chr(&H1C) & Chr(&H70) & Chr(&H1) & Chr(&H0)
            End If
            vPRT.Write(vSeq)

        End If
    End Sub

    Public Shared Sub Alinha(ByRef vPRT As Object, ByVal vAlinha As String)
        Dim vSeq As String

        If ModImpressora = 1 Or ModImpressora = 2 Then

            ' With Option Compare Text, lowercase "c" and "r" match too. Any other value means
            ' left alignment.
            If vAlinha = "C" Then
                vSeq = Chr(&H1B) & Chr(&H61) & Chr(&H1)
                FlaAlign = 1
            ElseIf vAlinha = "R" Then
                vSeq = Chr(&H1B) & Chr(&H61) & Chr(&H2)
                FlaAlign = 2
            Else
                vSeq = Chr(&H1B) & Chr(&H61) & Chr(&H0)
                FlaAlign = 0
            End If
            vPRT.Write(vSeq)
        Else
            If vAlinha = "C" Then
                FlaAlign = 1
            ElseIf vAlinha = "R" Then
                FlaAlign = 2
            Else
                FlaAlign = 0
            End If
        End If
    End Sub
    Public Shared Sub Italic(ByRef vPRT As Object, ByVal vFlag As Boolean)

        Dim vSeq As String

        ' Both raw dialects share this pair of italic sequences.
        If ModImpressora = 1 Or ModImpressora = 2 Then

            If vFlag Then
                vSeq = Chr(27) & Chr(52)
            Else
                vSeq = Chr(27) & Chr(53)
            End If
            vPRT.Write(vSeq)
        Else
            If vFlag Then
                vPRT.FontItalic = True
            Else
                vPRT.FontItalic = False
            End If
        End If
    End Sub

    Public Shared Sub Bold(ByRef vPRT As Object, ByVal vFlag As Boolean)

        Dim vSeq As String

        ' The dialects differ: mode 1 sends an on/off parameter byte, while mode 2 uses two
        ' separate commands.
        If ModImpressora = 1 Then

            If vFlag Then
                vSeq = Chr(&H1B) & Chr(&H45) & Chr(&H1)
            Else
                vSeq = Chr(&H1B) & Chr(&H45) & Chr(&H0)
            End If
            vPRT.Write(vSeq)

        ElseIf ModImpressora = 2 Then
            If vFlag Then
                vSeq = Chr(&H1B) & Chr(&H45)
            Else
                vSeq = Chr(&H1B) & Chr(&H46)
            End If
            vPRT.Write(vSeq)
        Else
            If vFlag Then
                vPRT.FontBold = True
            Else
                vPRT.FontBold = False
            End If
        End If
    End Sub

    Public Shared Sub Condensado(ByRef vPRT As Object, ByVal vFlag As Boolean)
        Dim vSeq As String

        If ModImpressora = 2 Then
            If vFlag Then
                vSeq = Chr(&H1B) & Chr(&H21) & Chr(&H1)
            Else
                vSeq = Chr(&H1B) & Chr(&H21) & Chr(&H0)
            End If
            vPRT.Write(vSeq)
        ElseIf ModImpressora = 1 Then
            If vFlag Then
                vSeq = Chr(27) & Chr(15)
            Else
                vSeq = Chr(&H1B) & Chr(&H50)
            End If
            vPRT.Write(vSeq)
        Else
            ' The Printer branch ignores vFlag and always sets FontSize 6, which is the size
            ' ImprimeTexto checks to choose its 57-column centring width.
            vPRT.FontSize = 6
        End If
    End Sub

End Class
