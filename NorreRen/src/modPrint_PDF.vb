' Draws wrapped text, a logo image, a Code 128 C barcode and the fixed frame of the DANFE page
' onto a PdfSharp XGraphics surface. Text is first passed through mSubQuebraTexto_PDF, which asks
' gFunPegaComp_PDF where each line must be cut to fit a width, and the measuring and printing
' routines then walk the resulting CR LF separated lines. gSubmImprimeMascaraDanfe_PDF builds the
' page mask from literal offsets multiplied by the shared scale gCen2Pix_PDF, plus column
' positions and flags held at module level elsewhere (mnPrtIniVDe, mnBotQuadProd, mnContig,
' gParImpRasc and others), calling gfunPrintTexto_PDF for its captions and mSubPrintLogo_PDF for
' the logo. gCen2Pix_PDF has to hold its value before any of these routines draws. Option Compare
' Text makes the string tests here, such as the alignment codes and the InStr searches,
' case-insensitive.
Option Compare Text
Option Explicit On
Imports System.Data.SqlClient
Imports NorreRen.modPrint
Imports PdfSharp
Imports PdfSharp.Drawing
Imports Brushes = PdfSharp.Drawing.XBrushes

Module modPrint_PDF

    ''' <summary>
    ''' Shared scale factor: each literal layout offset in this module is multiplied by it to get
    ''' drawing coordinates, and vMaxHeigh divides the page height by it, so it must be set before
    ''' any routine here runs. Example: with a value of 20, the offset 0.25 becomes 5 drawing units.
    ''' </summary>
    Public gCen2Pix_PDF As Single

    '-----------------------------------------------------------------------
    ' Retorna a altura conforme o font selecionado
    '-----------------------------------------------------------------------
    Public Function gfunGetHeight_PDF(ByVal vTexto As String, _
                                          ByVal vWidth As Integer, _
                                          ByVal vFont As XFont, _
                                          ByVal vBrush As XBrush, _
                                          ByVal vAlign As String, _
                                          ByVal e As XGraphics, _
                                          Optional ByVal vTruncate As Boolean = False) As Single


        ' Measures text height without drawing anything: the text is wrapped to vWidth, split on
        ' CR LF, and the heights MeasureString reports for each line are added up in the
        ' function's return variable. Empty text returns 0. Example: three wrapped lines each
        ' measuring 7 units give 21.
        Dim Texto As String = vTexto
        Dim Frase As String

        Dim vSize As New XSize

        gfunGetHeight_PDF = 0

        ' A width of 0 skips wrapping, so only the line breaks already present in the text split
        ' it.
        If vWidth <> 0 Then Texto = mSubQuebraTexto_PDF(Texto, vWidth, vFont, e)
        While Texto <> ""
            ' vbNewLine is the two characters CR LF, hence the +2 that skips past it; the phrase
            ' ends just before the break. Text with no break left becomes the last phrase and
            ' empties Texto, which ends the loop.
            If InStr(Texto, vbNewLine) > 0 Then
                Frase = Mid(Texto, 1, InStr(Texto, vbNewLine) - 1)
                Texto = Mid(Texto, InStr(Texto, vbNewLine) + 2)
            Else
                Frase = Texto
                Texto = ""
            End If

            ' Each line is measured with the same font it would be printed in, so the total
            ' matches the vertical space gfunPrintTexto_PDF uses for the same input.
            vSize = e.MeasureString(Frase, vFont)
            gfunGetHeight_PDF = gfunGetHeight_PDF + vSize.Height

            ' With vTruncate the function returns after the first line, so the result is the
            ' height of that one line; in the three-line example it would be 7 instead of 21.
            If vTruncate Then
                Exit Function
            End If

        End While
    End Function

    '-----------------------------------------------------------------------
    ' Retorno sem ser por Referencia de vPos
    '-----------------------------------------------------------------------
    Public Sub gfunPrintTexto_PDF(ByVal vTexto As String, _
                                          ByRef vPos As XRect, _
                                          ByVal vWidth As Single, _
                                          ByVal vFont As XFont, _
                                          ByVal vBrush As XBrush, _
                                          ByVal vAlign As String, _
                                          ByVal e As XGraphics, _
                                          Optional ByVal vTruncate As Boolean = False)
        ' Draws the text at vPos, wrapped to vWidth and aligned inside it, one line per CR LF
        ' after wrapping. vPos is ByRef: on return Y holds the top of the last line drawn and, for
        ' centred or right alignment, X holds that line's shifted left edge, so callers that reuse
        ' the rectangle set X and Y again first, as gSubmImprimeMascaraDanfe_PDF does before each
        ' call.
        Dim Texto As String = vTexto
        Dim Frase As String

        Dim vSize As New XSize
        ' The starting X is kept because vPos.X is overwritten per line for C and R; every line is
        ' aligned from this fixed origin instead of from the previous line's shifted position.
        Dim vBaseX As Double = vPos.X

        ' vWidth is a Single here but mSubQuebraTexto_PDF takes an Integer, so the wrap width is
        ' converted to a whole number while the alignment arithmetic below keeps the fractional
        ' value.
        If vWidth <> 0 Then Texto = mSubQuebraTexto_PDF(Texto, vWidth, vFont, e)
        While Texto <> ""
            If InStr(Texto, vbNewLine) > 0 Then
                Frase = Mid(Texto, 1, InStr(Texto, vbNewLine) - 1)
                Texto = Mid(Texto, InStr(Texto, vbNewLine) + 2)
            Else
                Frase = Texto
                Texto = ""
            End If

            vSize = e.MeasureString(Frase, vFont)


            If vAlign = "C" Then
                vPos.X = vBaseX + (vWidth - vSize.Width) / 2
                e.DrawString(Frase, vFont, vBrush, vPos, XStringFormats.TopLeft)
            ElseIf vAlign = "R" Then
                vPos.X = vBaseX + (vWidth - vSize.Width)
                e.DrawString(Frase, vFont, vBrush, vPos, XStringFormats.TopLeft)
            Else
                ' Left alignment leaves X untouched, so every line starts at vBaseX.
                e.DrawString(Frase, vFont, vBrush, vPos, XStringFormats.TopLeft)
            End If

            ' Y moves down by the line's height only when another line follows, so after the loop
            ' Y is the top of the last line rather than below it. Example: two lines of height 7
            ' starting at Y 50 are drawn at 50 and 57, and Y is left at 57.
            If Texto <> "" And vTruncate = False Then vPos.Y = vPos.Y + vSize.Height

            ' vTruncate draws only the first line and drops the rest of the wrapped text, without
            ' advancing Y.
            If vTruncate Then

                Exit Sub
            End If

        End While
    End Sub

    '-----------------------------------------------------------------------
    ' Retorno sem ser por Referencia de Frase
    '-----------------------------------------------------------------------
    Public Sub gfunPrintTextoDum_PDF(ByVal vTexto As String, _
                                          ByRef vPos As XRect, _
                                          ByVal vWidth As Integer, _
                                          ByVal vFont As XFont, _
                                          ByVal vBrush As XBrush, _
                                          ByVal vAlign As String, _
                                          ByVal e As XGraphics, _
                                          Optional ByVal vTruncate As Boolean = False)

        ' Runs the same wrapping and positioning steps as gfunPrintTexto_PDF but issues no
        ' DrawString, so its only effect is on vPos: X ends at the last line's aligned left edge
        ' and Y at the top of the last line.
        Dim Texto As String = vTexto
        Dim Frase As String
        Dim vSize As New XSize
        Dim vBaseX As Double = vPos.X

        If vWidth <> 0 Then Texto = mSubQuebraTexto_PDF(Texto, vWidth, vFont, e)
        While Texto <> ""
            If InStr(Texto, vbNewLine) > 0 Then
                Frase = Mid(Texto, 1, InStr(Texto, vbNewLine) - 1)
                Texto = Mid(Texto, InStr(Texto, vbNewLine) + 2)
            Else
                Frase = Texto
                Texto = ""
            End If

            vSize = e.MeasureString(Frase, vFont)

            ' Same alignment arithmetic as gfunPrintTexto_PDF; here vWidth is an Integer, so the
            ' centring works from a whole-number width.
            If vAlign = "C" Then
                vPos.X = vBaseX + (vWidth - vSize.Width) / 2
            ElseIf vAlign = "R" Then
                vPos.X = vBaseX + (vWidth - vSize.Width)
            End If

            ' Y advances only between lines, the same rule as in gfunPrintTexto_PDF, so both
            ' routines leave vPos in the same place for the same input and width.
            If Texto <> "" And vTruncate = False Then vPos.Y = vPos.Y + vSize.Height

            If vTruncate Then

                Exit Sub
            End If

        End While
    End Sub


    '-----------------------------------------------------------------------
    ' Pega o Ponto que corta a Tag para Quebra
    '-----------------------------------------------------------------------
    Public Function gFunPegaComp_PDF(ByVal vFrase As String, _
                             ByVal vWidth As Integer, _
                             ByVal vFont As XFont, _
                             ByVal e As XGraphics) As Integer

        ' Returns how many leading characters of vFrase to keep on a line of width vWidth. When
        ' the whole phrase fits, its full length is returned; otherwise prefixes are measured from
        ' an estimated length downward, and the first one that fits is cut at its last space,
        ' which stays at the end of the line, or at its own length when it has no space.
        Dim vComp As Long
        Dim Cont As Integer, Cont2 As Integer
        Dim vSize As XSize

        vSize = New XSize

        '---------------------------------------------------------------
        ' caso a frase caiba inteira , ja retorna o comprimento total
        '---------------------------------------------------------------
        vSize = e.MeasureString(vFrase, vFont)
        ' No cut needed; mSubQuebraTexto_PDF reads a result equal to the phrase length as keep the
        ' line whole.
        If vSize.Width <= vWidth Then
            Return Len(vFrase)
        End If
        '---------------------------------------------------------------


        '-------------------------------------------------------
        ' pega a quantidade maxima de letras que cabem na linha
        vSize = e.MeasureString(".", vFont)

        ' Starting count is the width divided by the width of a single '.', truncated by Int.
        ' Example: vWidth 100 and '.' measuring 2.5 give 40 characters to try first.
        vComp = Int(vWidth / vSize.Width)
        '-------------------------------------------------------


        If vComp > Len(vFrase) Then
            ' The first prefix tried is at most the whole phrase: a 30-character phrase with an
            ' estimate of 40 starts at 30.
            vComp = Len(vFrase)
        End If

        ' Shortens the prefix one character at a time and stops at the first one whose measured
        ' width fits, so the longest fitting prefix at or below the estimate is used.
        For Cont = vComp To 1 Step -1

            vSize = e.MeasureString(Mid(vFrase, 1, Cont), vFont)

            If vSize.Width <= vWidth Then
                ' Example: for 'ABC DEF GHI' where the first fitting prefix is 'ABC DEF G', the
                ' inner loop finds the space at position 8 and returns 8, so the line becomes 'ABC
                ' DEF ' and 'GHI' goes to the next line.
                If InStr(Mid(vFrase, 1, Cont), " ") > 0 Then
                    For Cont2 = Cont To 1 Step -1
                        If Mid(vFrase, Cont2, 1) = " " Then
                            Return Cont2
                        End If
                    Next Cont2
                Else
                    ' A fitting prefix without any space is cut mid-word at its own length.
                    Return Cont
                End If

            End If
        Next
        ' Reached only when no prefix of one or more characters fits; the estimate itself is
        ' returned, which is 0 when vWidth is narrower than '.', and a 0 makes mSubQuebraTexto_PDF
        ' keep the line unsplit.
        gFunPegaComp_PDF = vComp
    End Function

    '-----------------------------------------------------------------------
    ' Subrotina Para Encontrar os Pontos de Quebra do Texto
    '-----------------------------------------------------------------------
    Public Function mSubQuebraTexto_PDF(ByVal vTexto As String, _
                                        ByVal vCompr As Integer, _
                                        ByVal vFont As XFont, _
                                        ByVal e As XGraphics) As String
        ' Rebuilds the text with extra CR LF breaks so no line is wider than vCompr. Hard lines
        ' are taken one at a time; when gFunPegaComp_PDF returns a cut shorter than the line, the
        ' tail is pushed back to the front of the unread text and wrapped again on the next pass,
        ' so a long line is split as many times as it needs.
        Dim vStr As String, vStrTot As String, vStrLin As String
        Dim vPos As Long

        vStrTot = ""
        vStr = vTexto
        While vStr <> ""

            ' A line ending in CR LF is taken off the front; the +2 skips both break characters.
            If InStr(vStr, vbNewLine) > 0 Then
                vStrLin = Mid(vStr, 1, InStr(vStr, vbNewLine) - 1)
                vStr = Mid(vStr, InStr(vStr, vbNewLine) + 2)

                vPos = gFunPegaComp_PDF(vStrLin, vCompr, vFont, e)

                ' A cut of 0 or of the full length keeps the line as it is. Otherwise the tail
                ' plus a CR LF is put back ahead of the remaining text, keeping it a separate
                ' line. Example: a 25-character line cut at 10 keeps characters 1 to 10 now and
                ' queues 11 to 25 for the next pass.
                If vPos <> Len(vStrLin) And vPos > 0 Then
                    vStr = Mid(vStrLin, vPos + 1) & vbNewLine & vStr
                    vStrLin = Mid(vStrLin, 1, vPos)
                End If
            Else
                ' The last segment has no trailing break, so its tail is queued on its own,
                ' without adding a CR LF after it.
                vStrLin = vStr
                vStr = ""
                vPos = gFunPegaComp_PDF(vStrLin, vCompr, vFont, e)

                If vPos <> Len(vStrLin) And vPos > 0 Then
                    vStr = Mid(vStrLin, vPos + 1)
                    vStrLin = Mid(vStrLin, 1, vPos)
                End If
            End If

            ' Lines are joined with CR LF; while the output so far is empty or only spaces, the
            ' next line replaces it instead of being appended, so the result never begins with a
            ' break.
            If Trim(vStrTot) = "" Then
                vStrTot = vStrLin
            Else
                vStrTot = vStrTot & vbNewLine & vStrLin
            End If
        End While
        ' The returned text is what the measuring and printing routines split again on CR LF.
        Return vStrTot
    End Function


    '-----------------------------------------------------------------------
    ' Impressão do Logotipo
    '-----------------------------------------------------------------------
    Public Sub mSubPrintLogo_PDF(ByVal e As XGraphics, _
                             ByVal vTop As Integer, _
                             ByVal vLeft As Integer, _
                             Optional ByVal vMaxHeight As Integer = 0, _
                             Optional ByVal vMaxWidth As Integer = 0, _
                             Optional ByVal vSeqEmp As Integer = 1)

        ' Draws the logo file found in the application directory with its top-left at (vLeft,
        ' vTop), shrunk proportionally to vMaxHeight and vMaxWidth when those are non-zero. A
        ' missing file draws nothing. A PictureBox loads the file and reports its size; it and its
        ' image are disposed before returning.
        Dim vRect As New XRect
        Dim vPB As New System.Windows.Forms.PictureBox

        Dim vHeight As Integer
        Dim vWidth As Integer

        Dim vCam As String

        Dim vArq As String

        vCam = My.Application.Info.DirectoryPath

        ' File name is LogoImp.JPG for vSeqEmp 1 or less, otherwise with a three-digit suffix:
        ' vSeqEmp 2 gives LogoImp002.JPG.
        vArq = "LogoImp"
        If vSeqEmp > 1 Then vArq += Format(vSeqEmp, "000")
        vArq += ".JPG"

        ' Dir returns an empty string when the file is absent; the box is then released and the
        ' routine returns without drawing.
        If Dir(vCam & "\" & vArq).ToString = "" Then
            vPB.Dispose()
            Exit Sub
        End If

        vPB.Load(vCam & "\" & vArq)
        ' The image loaded from the file is held in vImgCarregada and disposed once mSubConvBitmap
        ' has been called with the box; the size and drawing below use whatever image the box
        ' holds after that call.
        Dim vImgCarregada As Image = vPB.Image

        mSubConvBitmap(vPB)
        vImgCarregada.Dispose()
        ' AutoSize makes the box take its image's size, which is read next as the unscaled logo
        ' size.
        vPB.SizeMode = PictureBoxSizeMode.AutoSize

        vHeight = vPB.Height
        vWidth = vPB.Width

        ' Without limits the logo is drawn at its natural size.
        vRect.Height = vHeight
        vRect.Width = vWidth

        ' Height limit: a taller image is scaled to vMaxHeight with its width scaled by the same
        ' ratio. Example: 400 x 200 with vMaxHeight 100 becomes 200 x 100; an image not taller
        ' than the limit keeps its size.
        If vMaxHeight <> 0 Then
            If vHeight > vMaxHeight Then
                vRect.Height = vMaxHeight
                vRect.Width = (vWidth * vMaxHeight) / vHeight
            Else
                vRect.Height = vPB.Height
                vRect.Width = vPB.Width
            End If
        End If

        ' This width rule runs after the height rule and shrinks its result further when it is
        ' still wider than vMaxWidth, so both limits are kept.
        If vMaxWidth <> 0 Then
            ' Reajusta para a largura máxima
            If vMaxHeight = 0 Then
                ' With no height limit the width rule starts from the natural size.
                vRect.Width = vPB.Width
                vRect.Height = vPB.Height
            End If
            ' Continuing the example, 200 x 100 with vMaxWidth 150 becomes 150 x 75; an image
            ' already narrower than the limit is left as it is.
            If vRect.Width > vMaxWidth Then
                vRect.Height = (vRect.Height * vMaxWidth) / vRect.Width
                vRect.Width = vMaxWidth
            End If
        End If

        ' Position is applied last so the scaling steps only touch the size.
        vRect.X = vLeft
        vRect.Y = vTop

        ' The image is stretched into vRect; afterwards the box's image and the box itself are
        ' disposed.
        e.DrawImage(vPB.Image, vRect)

        vPB.Image.Dispose()
        vPB.Dispose()

    End Sub
    '-----------------------------------------------------------------------
    ' Impressão de CodeBar128 - Code C
    '-----------------------------------------------------------------------
    Public Sub mSubPrintCodBar128C_PDF(ByVal vCodBarra As String, _
                                       ByVal e As XGraphics, _
                                       ByVal vX As Single, _
                                       ByVal vY As Single, _
                                       ByVal vLarg As Single)
        ' Encodes vCodBarra as Code 128 set C with BarcodeLib and draws the bitmap with its
        ' top-left at (vX, vY). vLarg is the width given to the encoder and the bar height is 1.2
        ' scaled units. Set C encodes pairs of digits, so the text, trimmed before encoding, is
        ' expected to be numeric.
        Dim vRect As New XRect
        Dim vPB As New System.Windows.Forms.PictureBox

        ' A 1 x 1 white bitmap is assigned before encoding so the box holds an image even if
        ' Encode throws; the disposal after the Try then still has an image to release.
        Dim vBmp As New Bitmap(1, 1)
        vBmp.SetPixel(0, 0, Color.White)

        vPB.Image = vBmp

        Dim b As New BarcodeLib.Barcode
        Dim vEncoding As BarcodeLib.TYPE
        Dim vHeight As Single    '(em pixels)
        ' The encoding is fixed to CODE128C; the check on it below is therefore always met.
        vEncoding = BarcodeLib.TYPE.CODE128C    '128   

        ' Tirando a margem das laterais
        vHeight = CSng(1.2 * gCen2Pix_PDF)

        Try
            If vEncoding <> Nothing Then
                vPB.Image = b.Encode( _
                    vEncoding, _
                    vCodBarra.Trim, _
                    Color.Black, _
                    Color.White, _
                    vLarg, _
                    vHeight)

                ' The box is sized to the encoded bitmap.
                vPB.Width = vPB.Image.Width
                vPB.Height = vPB.Image.Height

                ' Altura
                vRect.Height = vPB.Image.Height

                ' Largura
                vRect.Width = vPB.Image.Width * 0.73

                vRect.X = vX
                vRect.Y = vY

                ' The rectangle keeps the encoded height but only 0.73 of the width, so the
                ' barcode is drawn compressed horizontally. Example: a bitmap 300 wide is drawn
                ' 219 wide.
                e.DrawImage(vPB.Image, vRect)

            End If
        Catch ex As Exception
            ' Encoding or drawing errors are shown in a message box and not rethrown, so the
            ' caller continues and the page simply lacks the barcode.
            MessageBox.Show(ex.Message)
        End Try

        ' Both the box's current image and the placeholder are released, whichever of them the box
        ' ended up holding.
        vPB.Image.Dispose()
        vBmp.Dispose()
        vPB.Dispose()

    End Sub

#Region "Subs de impressão da DANFE - PDF"

    ''' <summary>
    ''' Draws the fixed frame of the DANFE page: rules, boxes and captions, without the invoice
    ''' values. vFlaPagAdi False marks the first page, which gets the receipt stub, recipient,
    ''' billing, tax and carrier blocks and the additional-data box; additional pages get a shorter
    ''' frame with the product table starting higher. vFlaImpCCe draws a correction-letter layout in
    ''' place of the product area, vFlaImp = 1 gives the tax block seven lower fields, and
    ''' module-level flags choose watermarks and contingency variants.
    ''' </summary>
    Public Sub gSubmImprimeMascaraDanfe_PDF(ByVal e As XGraphics, _
                                            ByVal vFlaPagAdi As Boolean, _
                                            ByVal vFlaImp As Integer, _
                                            Optional ByVal vFlaImpCCe As Boolean = False)
        ' Company name read from SysEmpresa for gnSeqEmp; it stays empty when the query cannot be
        ' opened or returns no row, and the receipt sentence is then printed without a name.
        Dim Txt As String = ""
        Dim StrSQL As String = ""
        Dim rs As SqlDataReader = Nothing

        '---------------------------------------------------------------------------------------
        ' Pega o Nome da Empresa
        StrSQL = "SELECT * FROM SysEmpresa WHERE SeqReg = " & Str(gnSeqEmp) & " "
        ' Only RazSoc from the first row is used, and the reader is closed whenever it was opened.
        If gSubOpenDynaset(gDbSys, StrSQL, rs) Then
            If rs.Read Then
                Txt = gFunMostra(rs, "RazSoc", "")
            End If
            rs.Close()
        End If

        '-----------------------------------------------------------------------------------------

        Dim vTop As Integer = CInt(((-0.25) * gCen2Pix_PDF) + (gMargTop * gCen2Pix_PDF))
        ' Frame origin: the margins gMargTop and gMargEsq minus 0.25, scaled; vTop is rounded by
        ' CInt. Most X offsets below add 0.25 back, so the left border lands on the margin.
        ' Example: gMargEsq 1 and a scale of 20 give vLeft 15, and the border at vLeft + 5 = 20.
        Dim vLeft As Single = CSng((-0.25) * gCen2Pix_PDF + (gMargEsq * gCen2Pix_PDF))

        ' Page height converted back to layout units, less 0.5; it becomes the Y offset of the
        ' bottom rule of the additional-data box. Example: page height 800 and scale 20 give 39.5,
        ' so that rule is drawn at vTop + 790.
        Dim vMaxHeigh As Single = (e.PageSize.Height / gCen2Pix_PDF) - 0.5

        Dim vFont As XFont
        Dim vPos As XRect
        Dim vTexto As String
        ' One black pen 0.5 wide serves every solid rule on the page; only the cut line below the
        ' stub uses its own dashed pen.
        Dim vCor As XPen

        '-----------------------------------------------------------------------------------------
        ' PREPARA CORES
        vCor = New XPen(XColor.FromArgb(255, 0, 0, 0), 0.5)
        '-----------------------------------------------------------------------------------------


        Dim vY1 As Integer, vY2 As Integer, vX1 As Integer, vX2 As Integer  ' Posicoes que sera impresso

        ' Watermark text in light gray, drawn before the frame so the rules and captions painted
        ' afterwards lie on top of it. It appears when mnTipAmb is "2" or mnContig is set; each
        ' line is centred across 20.2 scaled units starting 0.25 right of vLeft.
        If mnTipAmb = "2" Or mnContig Then

            Dim vNTopRas As Single

            ' Verifica se é a primeira pagina
            If vFlaPagAdi = False Then
                ' The first watermark line starts 18 units below vTop on the first page and 9 on
                ' additional pages, whose frame above the product table is shorter.
                vNTopRas = 18
            Else
                vNTopRas = 9
            End If

            vFont = New XFont("Arial", 45, XFontStyle.Bold)

            '-----------------------------------------------------------------------------------------
            ' IMPRIME RASCUNHO
            If gParImpRasc = True Then

                ' With gParImpRasc the two draft lines are printed and the contingency lines are
                ' skipped, even when a contingency flag is also set.
                vFont = New XFont("Arial", 35, XFontStyle.Bold)
                vTexto = "RASCUNHO"
                vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

                ' Each watermark line moves the next one 1.5 units down.
                vNTopRas += 1.5

                vFont = New XFont("Arial", 35, XFontStyle.Bold)
                vTexto = "Formulário sem valor Fiscal"
                vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

                vNTopRas += 1.5

            ElseIf (mnContig) Or (mnContig2) Then
                '-----------------------------------------------------------------------------------------
                ' IMPRIME DANFE EM CONTIGENCIA

                vFont = New XFont("Arial", 35, XFontStyle.Bold)
                ' Contingency text: three lines, plus the justification and timestamp when
                ' mnContig2 is set. mnContig2 by itself reaches this branch only when mnTipAmb is
                ' "2", because the enclosing If tests just mnTipAmb and mnContig.
                vTexto = "DANFE em Contigência"
                vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

                vNTopRas += 1.5

                vFont = New XFont("Arial", 35, XFontStyle.Bold)
                vTexto = "Impresso em decorrência"
                vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

                vNTopRas += 1.5

                vFont = New XFont("Arial", 35, XFontStyle.Bold)
                vTexto = "de problemas têcnicos"
                vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

                vNTopRas += 1.5

                '------------------------------------------------------------------------------------
                If mnContig2 Then

                    vFont = New XFont("Arial", 20, XFontStyle.Bold)
                    ' msContdhCont is sliced by position: characters 9-10, 6-7, 1-4 and 12-19 are
                    ' printed as day/month/year and time, so a value laid out as
                    ' yyyy-mm-ddThh:mm:ss appears as dd/mm/yyyy hh:mm:ss after the justification
                    ' in msContxJust, in a smaller 20 pt font.
                    vTexto = msContxJust & " " & _
                             Mid(msContdhCont, 9, 2) & "/" & _
                             Mid(msContdhCont, 6, 2) & "/" & _
                             Mid(msContdhCont, 1, 4) & " " & _
                             Mid(msContdhCont, 12, 8)
                    vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                    vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

                    vNTopRas += 1.6

                End If

            End If

            '-----------------------------------------------------------------------------------------
            ' IMPRIME SEM VALOR FISCAL CASO AMBIENTE DE HOMOLOGACAO
            If mnTipAmb = "2" Then

                ' In contingency the no-fiscal-value line continues at the current offset in 35
                ' pt; otherwise it drops 3 more units and uses 45 pt. Trace for a first page in
                ' draft mode only: 18, 19.5 after the first draft line, 21 after the second, 24
                ' after the +3, so the line is drawn at vTop + 24 scaled units.
                If (mnContig) Or (mnContig2) Then
                    vFont = New XFont("Arial", 35, XFontStyle.Bold)
                Else
                    vNTopRas += 3

                    vFont = New XFont("Arial", 45, XFontStyle.Bold)
                End If

                vTexto = "SEM VALOR FISCAL"
                vPos.Y = vTop + (vNTopRas * gCen2Pix_PDF)
                vPos.X = vLeft + (0.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.LightGray, "C", e)

            End If
        End If


        ' The receipt stub and the dashed cut line under it go on the first page and on
        ' correction-letter pages; additional invoice pages start directly with the header.
        If vFlaPagAdi = False Or vFlaImpCCe = True Then


            ' Non-zero mnFlaPrtFreCanh draws two identical stubs side by side, each with rules at
            ' 0.42, 1.02 and 2.12: the left one from 0.25 to 10.05 and the right one from 10.3 to
            ' 20.1, with a 0.25 gap between them.
            If mnFlaPrtFreCanh <> 0 Then ' Imprime em modo Paisagem
                ' I. Canhoto
                ' (2.12 cm)
                vY1 = CInt(vTop + (0.42 * gCen2Pix_PDF))


                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (10.05 * gCen2Pix_PDF))

                ' 1 - Linha
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                vX1 = CInt(vLeft + (10.3 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))

                ' 1 - Linha
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' (22.1 cm)
                vY1 = CInt(vTop + (1.02 * gCen2Pix_PDF))


                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (10.05 * gCen2Pix_PDF))

                ' 1 - Linha
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                vX1 = CInt(vLeft + (10.3 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))

                ' 1 - Linha
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' (32.1 cm)
                vY1 = CInt(vTop + (2.12 * gCen2Pix_PDF))


                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (10.05 * gCen2Pix_PDF))

                ' 1 - Linha
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                vX1 = CInt(vLeft + (10.3 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))

                ' 1 - Linha
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)
                '----------------------------------------------
                ' Coluna

                '22.5 cm
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                ' Outer verticals of both stubs span the whole stub height, 0.42 to 2.12.
                vY1 = CInt(vTop + (0.42 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (2.12 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (10.05 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (10.3 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '> 2.5 --|
                vX1 = CInt(vLeft + (2.75 * gCen2Pix_PDF))
                ' Inner dividers cover only the lower row, 1.02 to 2.12: 2.75 and 8.05 split the
                ' left stub and 12.8 and 18.1 the right one, each 2.5 and 7.8 from its stub's left
                ' edge, so both stubs have the same cells.
                vY1 = CInt(vTop + (1.02 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (2.12 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '>  8.05 --|
                vX1 = CInt(vLeft + (8.05 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '> 12.8 --|
                vX1 = CInt(vLeft + (12.8 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '> 18.1 --|
                vX1 = CInt(vLeft + (18.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '-----------------------------------------------------------
                ' Parte Reservada a Autenticação (Recebe)
                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                ' Captions sit 0.03 below their rule and just right of the border; the receipt
                ' sentence is wrapped to 9.4 units so it stays inside each 9.8-wide stub.
                vTexto = "RECEBEMOS DE " & Txt & " OS PRODUTOS E/OU SERVIÇOS CONSTANTES NA NOTA FISCAL ELETRÔNICA INDICADO AO LADO"
                vPos.Y = vTop + (0.45 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.27 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 9.4 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                ' Same sentence in the right stub, shifted by the stub offset of about 10.05.
                vPos.Y = vTop + (0.45 * gCen2Pix_PDF)
                vPos.X = vLeft + (10.32 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 9.4 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                '-----------------------------------------------------------------------------

                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                vTexto = "DATA DE RECEBIMENTO"
                vPos.Y = vTop + (1.05 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "DATA DE RECEBIMENTO"
                vPos.Y = vTop + (1.05 * gCen2Pix_PDF)
                vPos.X = vLeft + (10.35 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "IDENTIFICAÇÃO E ASSINATURA DO RECEBEDOR"
                vPos.Y = vTop + (1.05 * gCen2Pix_PDF)
                vPos.X = vLeft + (2.78 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "IDENTIFICAÇÃO - EXCLUSIVO TRANSPORTADORA"
                vPos.Y = vTop + (1.05 * gCen2Pix_PDF)
                vPos.X = vLeft + (12.83 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                ' NF-e is centred in the 2-unit cell that starts at the inner divider: 8.05 to
                ' 10.05 on the left stub and 18.1 to 20.1 on the right.
                vTexto = "NF-e"
                vPos.Y = vTop + (1.05 * gCen2Pix_PDF)
                vPos.X = vLeft + (8.05 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 2 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)

                vTexto = "NF-e"
                vPos.Y = vTop + (1.05 * gCen2Pix_PDF)
                vPos.X = vLeft + (18.1 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 2 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)

            Else    ' Modo RETRATO

                ' Single full-width stub: rules at 0.42 and 2.12 across 0.25 to 20.1, and the
                ' middle rule at 1.27 only up to 16.1, where the number and series box on the
                ' right begins.
                vY1 = CInt(vTop + (0.42 * gCen2Pix_PDF))

                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                vY1 = CInt(vTop + (1.27 * gCen2Pix_PDF))

                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (16.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                vY1 = CInt(vTop + (2.12 * gCen2Pix_PDF))

                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' Coluna
                vX1 = CInt(vLeft + (16.1 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (0.42 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (2.12 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                ' The divider at 4.1 splits only the lower row, separating the receipt date field
                ' from the signature field.
                vX1 = CInt(vLeft + (4.1 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (1.27 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (2.12 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '-------------
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (0.42 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (2.12 * gCen2Pix_PDF))
                '-------------
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (0.42 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (2.12 * gCen2Pix_PDF))
                '-------------
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '-----------------------------------------------------------
                ' Parte Reservada a Autenticação (Recebe)
                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                vTexto = "RECEBEMOS DE " & Txt & " OS PRODUTOS E/OU SERVIÇOS CONSTANTES NA NOTA FISCAL ELETRÔNICA INDICADO AO LADO"
                vPos.Y = vTop + (0.45 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                '-----------------------------------------------------------------------------

                vTexto = "DATA DE RECEBIMENTO"
                vPos.Y = vTop + (1.3 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "IDENTIFICAÇÃO E ASSINATURA DO RECEBEDOR"
                vPos.Y = vTop + (1.3 * gCen2Pix_PDF)
                vPos.X = vLeft + (4.13 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                '------------------------------------------------------------------------------------

                vFont = New XFont("Arial", 8, XFontStyle.Bold)

                ' Bold 8 pt captions for the number box from 16.1 to 20.1: NF-e centred, N° and
                ' SÉRIE left-aligned below it.
                vTexto = "NF-e"
                vPos.Y = vTop + (0.45 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.1 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 4.5 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)

                vTexto = "N°"
                vPos.Y = vTop + (0.9 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.1 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 4.5 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "SÉRIE:"
                vPos.Y = vTop + (1.4 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.1 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 4.5 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
            End If
            '--------------------------------------------------------------------------
            ' Corte

            Dim cAux3 As XPen

            ' Dashed pen for the cut line: black, 0.5 wide, Custom style with a pattern of 3 on
            ' and 4 off.
            cAux3 = New XPen(XColor.FromArgb(255, 0, 0, 0), 0.5)
            cAux3.DashStyle = XDashStyle.Custom

            cAux3.DashPattern = New Double() {3, 4}

            ' The cut line at 2.33 lies between the stub's bottom rule at 2.12 and the header's
            ' top rule at 2.54.
            vY1 = CInt(vTop + (2.33 * gCen2Pix_PDF))

            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(cAux3, vX1, vY1, vX2, vY1)

        End If
        '--------------------------------------------------------------------------

        ' (25.4cm)
        vY1 = CInt(vTop + (2.54 * gCen2Pix_PDF))

        'Linha Principal/Legenda- Horizontal
        vX1 = CInt(vLeft + (9.75 * gCen2Pix_PDF))
        ' From here on the header is drawn for every page type. The top rule starts at 9.75 and
        ' the left border only at 6.46, so the logo area at the top left has no border above or
        ' beside it.
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        ' (40.2)
        vY1 = CInt(vTop + (4.02 * gCen2Pix_PDF))

        'Linha Natureza Operacao
        vX1 = CInt(vLeft + (12.29 * gCen2Pix_PDF))
        ' The column from 12.29 to 20.1 is divided by rules at 4.02, 4.87 and 4.98.
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        ' (40.2)
        vY1 = CInt(vTop + (4.02 * gCen2Pix_PDF))

        'Linha CNPJ
        vX1 = CInt(vLeft + (12.29 * gCen2Pix_PDF))
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        ' (48.7)
        vY1 = CInt(vTop + (4.87 * gCen2Pix_PDF))

        'Linha Inscrição Estadual
        vX1 = CInt(vLeft + (12.29 * gCen2Pix_PDF))
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        ' (49.8)
        vY1 = CInt(vTop + (4.98 * gCen2Pix_PDF))

        'Linha Inscrição Estadual Subst
        vX1 = CInt(vLeft + (12.29 * gCen2Pix_PDF))
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        ' (64.6  )
        vY1 = CInt(vTop + (6.46 * gCen2Pix_PDF))

        'Linha Natureza Operacao
        vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
        ' Full-width rules at 6.46, 7.31 and 8.16 bound the nature-of-operation row and the
        ' registration row under it.
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        ' (73.1  )
        vY1 = CInt(vTop + (7.31 * gCen2Pix_PDF))

        'Linha Nome
        vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        '  (81.6)
        vY1 = CInt(vTop + (8.16 * gCen2Pix_PDF))

        'Linha Endereco -  Bairro
        vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
        vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        e.DrawLine(vCor, vX1, vY1, vX2, vY1)

        '--------------------------------------------------------------------------------
        'Linha Coluna Dentro - Superior
        '> 9.75  (s linha 25.4)
        vX1 = CInt(vLeft + (9.75 * gCen2Pix_PDF))
        vY1 = CInt(vTop + (2.54 * gCen2Pix_PDF))
        vY2 = CInt(vTop + (6.46 * gCen2Pix_PDF))

        ' The vertical at 9.75 runs 2.54 to 6.46 and the one at 12.29 continues down to 7.31, so
        ' the right-hand column extends through the nature-of-operation row.
        e.DrawLine(vCor, vX1, vY1, vX1, vY2)

        '> 12.29 (s linha 25.4)
        vX1 = CInt(vLeft + (12.29 * gCen2Pix_PDF))
        vY2 = CInt(vTop + (7.31 * gCen2Pix_PDF))

        e.DrawLine(vCor, vX1, vY1, vX1, vY2)

        '--------------------------------------------------------------------------------
        '> 7.11
        vX1 = CInt(vLeft + (7.11 * gCen2Pix_PDF))
        vY1 = CInt(vTop + (7.31 * gCen2Pix_PDF))
        vY2 = CInt(vTop + (8.16 * gCen2Pix_PDF))

        ' 7.11 and 13.97 split the 7.31 to 8.16 row into three fields, captioned at 7.14 and 14.
        e.DrawLine(vCor, vX1, vY1, vX1, vY2)

        '> 13.97
        vX1 = CInt(vLeft + (13.97 * gCen2Pix_PDF))

        e.DrawLine(vCor, vX1, vY1, vX1, vY2)

        '> 0.25
        vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
        vY1 = CInt(vTop + (6.46 * gCen2Pix_PDF))

        ' The left border covers 6.46 to 8.16 while the right border at 20.1 spans 2.54 to 8.16;
        ' vY2 still holds 8.16 from the previous step.
        e.DrawLine(vCor, vX1, vY1, vX1, vY2)

        '> 20.1
        vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
        vY1 = CInt(vTop + (2.54 * gCen2Pix_PDF))

        e.DrawLine(vCor, vX1, vY1, vX1, vY2)

        '--------------------------------------------------------------------------------

        vX1 = CInt(vLeft + (11.6 * gCen2Pix_PDF))
        vY1 = CInt(vTop + (4.17 * gCen2Pix_PDF))
        ' DrawRectangle takes a width and a height, so vX2 and vY2 are sizes here, 0.45 by 0.6,
        ' not end points as in the DrawLine calls; the box sits to the right of the entry/exit
        ' captions at 9.9.
        vX2 = CInt(0.45 * gCen2Pix_PDF)
        vY2 = CInt(0.6 * gCen2Pix_PDF)

        e.DrawRectangle(vCor, vX1, vY1, vX2, vY2)

        '-------------------------------------------------------
        ' IMAGEM DO LOGOTIPO
        mSubPrintLogo_PDF(e, CInt(vTop + (2.5 * gCen2Pix_PDF)), CInt(vLeft + (0.3 * gCen2Pix_PDF)), _
                        CInt(3.2 * gCen2Pix_PDF), CInt(3.2 * gCen2Pix_PDF), gnSeqEmp)
        '-------------------------------------------------------


        ' DANFE
        If Not (gParImpRasc = True) Then
            ' The logo call above places the image 2.5 below vTop and 0.3 right of vLeft, within
            ' 3.2 by 3.2 scaled units, with gnSeqEmp selecting the file. The DANFE title and the
            ' three lines under it are left out when gParImpRasc is set.
            vFont = New XFont("Arial", 8, XFontStyle.Bold)
            vTexto = "DANFE"
            vPos.Y = vTop + (2.57 * gCen2Pix_PDF)
            vPos.X = vLeft + (9.75 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 2.5 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)
        End If

        ' N°
        vFont = New XFont("Arial", 10, XFontStyle.Bold)
        ' N° is printed in every mode; the series and sheet captions follow in the same column at
        ' 5.7 and 6.05.
        vTexto = "N°"
        vPos.Y = vTop + (5.2 * gCen2Pix_PDF)
        vPos.X = vLeft + (9.75 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 2.5 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


        If Not (gParImpRasc = True) Then
            vFont = New XFont("Arial", 6, XFontStyle.Bold)
            vTexto = "DOCUMENTO AUXILIAR"
            vPos.Y = vTop + (3.07 * gCen2Pix_PDF)
            vPos.X = vLeft + (9.72 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 2.7 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)

            vTexto = "DA NOTA FISCAL"
            vPos.Y = vTop + (3.32 * gCen2Pix_PDF)
            vPos.X = vLeft + (9.72 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 2.7 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)

            vTexto = "ELETRÔNICA"
            vPos.Y = vTop + (3.57 * gCen2Pix_PDF)
            vPos.X = vLeft + (9.72 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 2.7 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)
        End If


        ' Captions for the entry/exit code, 0.33 apart, next to the small box drawn above.
        vFont = New XFont("Arial", 6, XFontStyle.Regular)
        vTexto = "0 - ENTRADA"
        vPos.Y = vTop + (4.17 * gCen2Pix_PDF)
        vPos.X = vLeft + (9.9 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        vTexto = "1 - SAÍDA"
        vPos.Y = vTop + (4.5 * gCen2Pix_PDF)
        vPos.X = vLeft + (9.9 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        vTexto = "SERIE"
        vPos.Y = vTop + (5.7 * gCen2Pix_PDF)
        vPos.X = vLeft + (9.75 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        vTexto = "FOLHA"
        vPos.Y = vTop + (6.05 * gCen2Pix_PDF)
        vPos.X = vLeft + (9.75 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        ' The access-key caption is also left out in draft mode.
        If Not (gParImpRasc = True) Then
            vTexto = "CHAVE DE ACESSO"
            vPos.Y = vTop + (4.05 * gCen2Pix_PDF)
            vPos.X = vLeft + (12.32 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
        End If


        vFont = New XFont("Arial", 5, XFontStyle.Regular)

        vTexto = "NATUREZA DA OPERAÇÃO"
        vPos.Y = vTop + (6.49 * gCen2Pix_PDF)
        vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


        If Not (gParImpRasc = True) Then

            ' The caption of the field at 12.32 depends on mnContig: a contingency page labels it
            ' as NF-e data instead of the authorisation protocol.
            If mnContig Then
                vTexto = "DADOS DA NF-e"
            Else
                vTexto = "PROTOCOLO DE AUTORIZAÇÃO DE USO"
            End If

            vPos.Y = vTop + (6.49 * gCen2Pix_PDF)
            vPos.X = vLeft + (12.32 * gCen2Pix_PDF)

            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
        End If


        vTexto = "INSCRIÇÃO ESTADUAL"
        vPos.Y = vTop + (7.34 * gCen2Pix_PDF)
        vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        vTexto = "INSCRIÇÃO ESTADUAL DO SUBST.TRIBUT."
        vPos.Y = vTop + (7.34 * gCen2Pix_PDF)
        vPos.X = vLeft + (7.14 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        vTexto = "CNPJ"
        vPos.Y = vTop + (7.34 * gCen2Pix_PDF)
        vPos.X = vLeft + (14 * gCen2Pix_PDF)
        gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        ' Correction-letter layout: stacked boxes for the title (8.58 to 9.42), event and protocol
        ' (9.52 to 10.37), conditions of use (10.47 to 13.67) and correction text (13.77 to
        ' 15.87), each with its own side borders and 0.1 gaps between boxes. No product table or
        ' additional-data box is drawn in this case.
        If vFlaImpCCe = True Then
            ' (85.8 cm)
            vY1 = CInt(vTop + (8.58 * gCen2Pix_PDF))

            '--------------------------------------------------------------------------------
            'Linha CCE Tipo Evento
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            '--------------------------------------------------------------------------------
            'Linha CCE Tipo Evento
            '  (94.2)
            vY1 = CInt(vTop + (9.42 * gCen2Pix_PDF))

            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            '--------------------------------------------------------------------------------
            ' Texto - "Carta de Correção"
            vFont = New XFont("Arial", 14, XFontStyle.Bold)
            ' Title in 14 pt bold, centred across 20.2 units from 0.28.
            vTexto = "CC-e - Carta de Correção Eletrônica"
            vPos.Y = vTop + (8.68 * gCen2Pix_PDF)
            vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 20.2 * gCen2Pix_PDF, vFont, Brushes.Black, "C", e)

            '--------------------------------------------------------------------------------
            ' Coluna CCE

            'Coluna Carta de Correção - Vertical Esquerda
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (8.58 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (9.42 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            'Coluna Carta de Correção - Vertical Direita
            vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (8.58 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (9.42 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            '--------------------------------------------------------------------------------
            'Linha Ident. 1 
            ' (95.2)
            vY1 = CInt(vTop + (9.52 * gCen2Pix_PDF))

            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            '--------------------------------------------------------------------------------
            'Linha Ident. 2
            vY1 = CInt(vTop + (10.37 * gCen2Pix_PDF))

            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            '--------------------------------------------------------------------------------
            'Coluna Ident. 1 - t.evento , jsut, csta
            vY1 = CInt(vTop + (9.52 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (10.37 * gCen2Pix_PDF))
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            ' The divider at 7.75 separates the event field from the protocol field in the 9.52 to
            ' 10.37 row.
            vX1 = CInt(vLeft + (7.75 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)
            '--------------------------------------------------------------------------------
            ' Ident. 1

            '-----------------------------------
            ' Ident. 1 - Evento txt

            vFont = New XFont("Arial", 5, XFontStyle.Regular)
            vTexto = "EVENTO"
            vPos.Y = vTop + (9.55 * gCen2Pix_PDF)
            vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            '-----------------------------------
            ' Ident. 1 - Just txt
            vTexto = "PROTOCOLO DE AUTORIZAÇÃO DE USO"
            vPos.Y = vTop + (9.55 * gCen2Pix_PDF)
            vPos.X = vLeft + (7.78 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
            '-----------------------------------
            ' Ident. 2 - Just txt

            ' (104.7)
            vY1 = CInt(vTop + (10.47 * gCen2Pix_PDF))

            'Linha Ident. 2
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            ' (136.7)
            vY1 = CInt(vTop + (13.67 * gCen2Pix_PDF))

            'Linha CCE Tipo Evento
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            '--------------------------------------------------------------------------------
            'Coluna Carta de Correção - Vertical Esquerda
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (10.47 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (13.67 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            'Coluna Carta de Correção - Vertical Direita
            vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (10.47 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (13.67 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)
            '--------------------------------------------------------------------------------
            ' Ident. 1 - Condicoes de Uso

            vFont = New XFont("Arial", 5, XFontStyle.Regular)
            ' Only the caption is drawn in the conditions and correction boxes, 0.03 below their
            ' top rules; the boxes are left empty by this routine.
            vTexto = "CONDIÇÕES DE USO"
            vPos.Y = vTop + (10.5 * gCen2Pix_PDF)
            vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            '--------------------------------------------------------------------------------
            ' Ident. 2 - Texto do CCe
            ' (137.7)
            vY1 = CInt(vTop + (13.77 * gCen2Pix_PDF))

            'Linha Ident. 2
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            ' (158.7)
            vY1 = CInt(vTop + (15.87 * gCen2Pix_PDF))

            'Linha CCE Tipo Evento
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            '--------------------------------------------------------------------------------
            'Coluna Carta de Correção - Vertical Esquerda
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (13.77 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (15.87 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            'Coluna Carta de Correção - Vertical Direita
            vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (13.77 * gCen2Pix_PDF))
            vY2 = CInt(vTop + (15.87 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)
            '--------------------------------------------------------------------------------
            ' Ident. 2 - Correção

            vFont = New XFont("Arial", 5, XFontStyle.Regular)
            vTexto = "CORREÇÃO"
            vPos.Y = vTop + (13.8 * gCen2Pix_PDF)
            vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

        Else


            '--------------------------------------------------------------------------------
            ' IMPRIME SOMENTE NA PRIMEIRA PAGINA
            If vFlaPagAdi = False Then

                ' (85.8 cm)
                vY1 = CInt(vTop + (8.58 * gCen2Pix_PDF))

                'Linha Destinatario/Remetente - Horizontal
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                ' Recipient block, first page only: full-width rules at 8.58, 9.43, 10.28 and
                ' 11.09.
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' (94.3)
                vY1 = CInt(vTop + (9.43 * gCen2Pix_PDF))

                'Linha Nome
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' (102.8)
                vY1 = CInt(vTop + (10.28 * gCen2Pix_PDF))

                'Linha Endereco -  Bairro
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' (110.9)
                vY1 = CInt(vTop + (11.09 * gCen2Pix_PDF))

                'Linha Fatura/Duplicata
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                'Linha Coluna Dentro - Superior
                '> 12.57

                vX1 = CInt(vLeft + (12.57 * gCen2Pix_PDF))
                ' Verticals per row: 12.57 in the top row, 17.4 through all three rows, 10.41 and
                ' 15.24 in the middle row, and 7.36, 11.42 and 12.56 in the bottom row.
                vY1 = CInt(vTop + (8.58 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (9.43 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '> 17.4
                vX1 = CInt(vLeft + (17.4 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (11.09 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------

                vX1 = CInt(vLeft + (10.41 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (9.43 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (10.28 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '> 15.24
                vX1 = CInt(vLeft + (15.24 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '---------------------------------------------------------------
                vX1 = CInt(vLeft + (7.36 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (10.28 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (11.09 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '---------------------------------------------------------------

                vX1 = CInt(vLeft + (11.42 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------

                vX1 = CInt(vLeft + (12.56 * gCen2Pix_PDF))

                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                'Coluna - Vertical Esquerda
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (8.58 * gCen2Pix_PDF))
                ' The outer borders reuse vY2 = 11.09 from the bottom-row dividers, so they span
                ' 8.58 to 11.09.
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                'Coluna - Vertical Direita
                vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Destinatario/Remetente
                vFont = New XFont("Arial", 6, XFontStyle.Bold)
                ' Section titles sit about 0.36 above the box they head (8.22 for the box at 8.58)
                ' in 6 pt bold; field captions inside boxes use 5 pt, 0.03 below a rule and 0.03
                ' right of a divider, e.g. CEP at 15.27 beside the divider at 15.24.
                vTexto = "DESTINATÁRIO / REMETENTE"
                vPos.Y = vTop + (8.22 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


                ' Nome/Razão Social
                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                vTexto = "NOME/RAZÃO SOCIAL"
                vPos.Y = vTop + (8.61 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "C.N.P.J./C.P.F."
                vPos.Y = vTop + (8.61 * gCen2Pix_PDF)
                vPos.X = vLeft + (12.6 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "DATA DA EMISSÃO"
                vPos.Y = vTop + (8.61 * gCen2Pix_PDF)
                vPos.X = vLeft + (17.43 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


                '-------------------------------------------------------------------------------
                ' Endereço | Bairro
                vTexto = "ENDEREÇO"
                vPos.Y = vTop + (9.46 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "BAIRRO/DISTRITO"
                vPos.Y = vTop + (9.46 * gCen2Pix_PDF)
                vPos.X = vLeft + (10.44 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "CEP"
                vPos.Y = vTop + (9.46 * gCen2Pix_PDF)
                vPos.X = vLeft + (15.27 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "DATA DE ENTRADA/SAIDA"
                vPos.Y = vTop + (9.46 * gCen2Pix_PDF)
                vPos.X = vLeft + (17.43 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                '-------------------------------------------------------------------------------
                ' Municipio | FONE/FAX | Uf | Insc. Estadual | DATA SAIDA
                vTexto = "MUNICÍPIO"
                vPos.Y = vTop + (10.31 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "FONE/FAX"
                vPos.Y = vTop + (10.31 * gCen2Pix_PDF)
                vPos.X = vLeft + (7.39 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "UF"
                vPos.Y = vTop + (10.31 * gCen2Pix_PDF)
                vPos.X = vLeft + (11.45 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "INSCRIÇÃO ESTADUAL"
                vPos.Y = vTop + (10.31 * gCen2Pix_PDF)
                vPos.X = vLeft + (12.59 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "HORA DA SAIDA"
                vPos.Y = vTop + (10.31 * gCen2Pix_PDF)
                vPos.X = vLeft + (17.43 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                '-------------------------------------------------------------------------------
                ' Fatura / Duplicata

                ' Primeiro (Codigo, descricao, vencimento)
                ' 5.25 (Valor)
                ' 10.25 (Codigo, descricao, vencimento)
                ' 15.25 ((Valor) (Codigo, descricao, vencimento))

                '--------------------------------------------------------------------------------
                ' (115.1)
                vY1 = CInt(vTop + (11.51 * gCen2Pix_PDF))

                'Linha Fatura/Duplicata
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                ' Billing box: one row from 11.51 to 12.36 split at 5.25, 10.25 and 15.25 into
                ' four cells, the first three 5 units wide and the last 4.85; the cells are left
                ' empty here.
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' (123.6)
                vY1 = CInt(vTop + (12.36 * gCen2Pix_PDF))

                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                ' Colunas Fatura/Duplicata
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (11.51 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (12.36 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (5.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (11.51 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (12.36 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (10.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (11.51 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (12.36 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (15.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (11.51 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (12.36 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (11.51 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (12.36 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)
                '--------------------------------------------------------------------------------
                vFont = New XFont("Arial", 6, XFontStyle.Bold)
                vTexto = "FATURA/DUPLICATA"
                vPos.Y = vTop + (11.16 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                '--------------------------------------------------------------------------------
                ' 127.8
                vY1 = CInt(vTop + (12.78 * gCen2Pix_PDF))
                vY2 = vY1
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                ' Tax block rules at 12.78, 13.63 and 14.48; vX1 and vX2 keep the full-width ends
                ' for the next two rules.
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                ' 136.3
                vY1 = CInt(vTop + (13.63 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)


                '--------------------------------------------------------------------------------
                ' 144.8
                vY1 = CInt(vTop + (14.48 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                ' Desenhando os Cabecalhos
                vY1 = CInt(vTop + (12.78 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (13.63 * gCen2Pix_PDF))

                '--------------------------------------------------------------------------------
                ' 4.31
                vX1 = CInt(vLeft + (4.31 * gCen2Pix_PDF))
                ' Upper tax row: dividers every 4.06 units (4.31, 8.37, 12.43, 16.49) make five
                ' fields, matching the five captions placed 0.03 right of them.
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' 8.37
                vX1 = CInt(vLeft + (8.37 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' 12.43
                vX1 = CInt(vLeft + (12.43 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' 16.49
                vX1 = CInt(vLeft + (16.49 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                ' vFlaImp = 1 adds the VALOR II field, so the lower row gets seven fields with
                ' dividers every 2.83 from 3.08; otherwise it has six fields with dividers every
                ' 3.3 from 3.55.
                If vFlaImp = 1 Then
                    '--------------------------------------------------------------------------------
                    ' 3.08
                    vX1 = CInt(vLeft + (3.08 * gCen2Pix_PDF))
                    vY1 = CInt(vTop + (13.63 * gCen2Pix_PDF))
                    vY2 = CInt(vTop + (14.48 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 5.91
                    vX1 = CInt(vLeft + (5.91 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 8.74
                    vX1 = CInt(vLeft + (8.74 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 11.57
                    vX1 = CInt(vLeft + (11.57 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 14.4
                    vX1 = CInt(vLeft + (14.4 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '-------------------------------------------------------------------------------------
                    ' 17.23
                    vX1 = CInt(vLeft + (17.23 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)
                Else
                    '--------------------------------------------------------------------------------
                    ' 3.55
                    vX1 = CInt(vLeft + (3.55 * gCen2Pix_PDF))
                    vY1 = CInt(vTop + (13.63 * gCen2Pix_PDF))
                    vY2 = CInt(vTop + (14.48 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 6.85
                    vX1 = CInt(vLeft + (6.85 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 10.15
                    vX1 = CInt(vLeft + (10.15 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 13.45
                    vX1 = CInt(vLeft + (13.45 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                    '--------------------------------------------------------------------------------
                    ' 16.75
                    vX1 = CInt(vLeft + (16.75 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)
                End If


                'Coluna - Vertical Esquerda
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (12.78 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (14.48 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)


                'Coluna - Vertical Direita
                vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (12.78 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (14.48 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)
                '--------------------------------------------------------------------------------
                ' Calculo do Imposto
                vFont = New XFont("Arial", 6, XFontStyle.Bold)
                vTexto = "CÁLCULO DO IMPOSTO"
                vPos.Y = vTop + (12.41 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                ' cabeçalho dos campos
                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                vTexto = "BASE DE CÁLCULO DO I.C.M.S."
                vPos.Y = vTop + (12.81 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "VALOR DO I.C.M.S."
                vPos.Y = vTop + (12.81 * gCen2Pix_PDF)
                vPos.X = vLeft + (4.34 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


                vTexto = "BASE DE CÁLCULO DO ICMS.ST"
                vPos.Y = vTop + (12.81 * gCen2Pix_PDF)
                vPos.X = vLeft + (8.4 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "VALOR DO I.C.M.S. SUBSTITUIÇÃO"
                vPos.Y = vTop + (12.81 * gCen2Pix_PDF)
                vPos.X = vLeft + (12.46 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "VALOR TOTAL DOS PRODUTOS"
                vPos.Y = vTop + (12.81 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.52 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                ' Lower-row captions follow the divider set chosen above, so a change to one set
                ' of offsets needs the same change in the other. Example: with vFlaImp = 1,
                ' DESCONTO sits at 8.77, just right of the 8.74 divider; otherwise at 6.88 beside
                ' 6.85.
                If vFlaImp = 1 Then
                    vTexto = "VALOR II"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "VALOR DO FRETE"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (3.11 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "VALOR DO SEGURO"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (5.94 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "DESCONTO"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (8.77 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "OUTRAS DESP.ACESSORIAS"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (11.6 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


                    vTexto = "VALOR TOTAL DO IPI"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (14.43 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "VALOR TOTAL DA NOTA"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (17.26 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                Else
                    vTexto = "VALOR DO FRETE"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "VALOR DO SEGURO"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (3.58 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                    vTexto = "DESCONTO"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (6.88 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "OUTRAS DESP.ACESSORIAS"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (10.18 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "VALOR TOTAL DO IPI"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (13.48 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                    vTexto = "VALOR TOTAL DA NOTA"
                    vPos.Y = vTop + (13.69 * gCen2Pix_PDF)
                    vPos.X = vLeft + (16.78 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                End If


                '--------------------------------------------------------------------------------
                '149
                vY1 = CInt(vTop + (14.9 * gCen2Pix_PDF))
                vY2 = vY1
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                ' Carrier block rules at 14.9, 15.75, 16.6 and 17.45; the dividers that follow are
                ' set per row, so each row has its own column split.
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                ' 157.5
                vY1 = CInt(vTop + (15.75 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                ' 166

                vY1 = CInt(vTop + (16.6 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                ' 174.5
                vY1 = CInt(vTop + (17.45 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                '--------------------------------------------------------------------------------
                ' Carta : 9.27 
                vX1 = CInt(vLeft + (9.27 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (14.9 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (17.45 * gCen2Pix_PDF))
                ' 9.27 runs through all three rows, 12.06 and 13.84 split only the first row,
                ' 16.13 and 16.89 the first two, and 3.17, 6.22, 14.1 and 17.53 only the third.
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 12.06
                vX1 = CInt(vLeft + (12.06 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (14.9 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (15.75 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 13.84
                vX1 = CInt(vLeft + (13.84 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 16.13
                vX1 = CInt(vLeft + (16.13 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (14.9 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (16.6 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 16.89
                vX1 = CInt(vLeft + (16.89 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 3.17
                vX1 = CInt(vLeft + (3.17 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (16.6 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (17.45 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 6.22
                vX1 = CInt(vLeft + (6.22 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 14.1
                vX1 = CInt(vLeft + (14.1 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 17.53
                vX1 = CInt(vLeft + (17.53 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Carta : 0.25
                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (14.9 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (17.45 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (14.9 * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                '--------------------------------------------------------------------------------
                ' Transporadora / Volumes Transportados
                vX1 = CInt(vLeft + (11.4 * gCen2Pix_PDF))
                ' Box for the freight-payer code at 11.4: again a width and a height (0.5 by 0.6),
                ' beside the freight captions at 9.3.
                vY1 = CInt(vTop + (15.01 * gCen2Pix_PDF))
                vX2 = CInt(0.5 * gCen2Pix_PDF)
                vY2 = CInt(0.6 * gCen2Pix_PDF)

                ' Desenha o Retangulo
                e.DrawRectangle(vCor, vX1, vY1, vX2, vY2)

                ' Transportadora / Volumes Transportados
                vFont = New XFont("Arial", 6, XFontStyle.Bold)
                vTexto = "TRANSPORTADOR/VOLUMES TRANSPORTADOS"
                vPos.Y = vTop + (14.56 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                vTexto = "NOME/RAZÃO SOCIAL"
                vPos.Y = vTop + (14.93 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "FRETE POR CONTA"
                vPos.Y = vTop + (14.93 * gCen2Pix_PDF)
                vPos.X = vLeft + (9.3 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                ' The two freight choices stack 0.25 apart under the FRETE POR CONTA caption.
                vTexto = "0 - EMITENTE"
                vPos.Y = vTop + (15.18 * gCen2Pix_PDF)
                vPos.X = vLeft + (9.3 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "1 - DESTINATÁRIO"
                vPos.Y = vTop + (15.43 * gCen2Pix_PDF)
                vPos.X = vLeft + (9.3 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "CODIGO ANTT"
                vPos.Y = vTop + (14.93 * gCen2Pix_PDF)
                vPos.X = vLeft + (12.09 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "PLACA DO VEICULO"
                vPos.Y = vTop + (14.93 * gCen2Pix_PDF)
                vPos.X = vLeft + (13.87 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "UF"
                vPos.Y = vTop + (14.93 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.16 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "CNPJ/CPF"
                vPos.Y = vTop + (14.93 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.92 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "ENDEREÇO"
                vPos.Y = vTop + (15.78 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "MUNICIPIO"
                vPos.Y = vTop + (15.78 * gCen2Pix_PDF)
                vPos.X = vLeft + (9.3 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "UF"
                vPos.Y = vTop + (15.78 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.16 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


                vTexto = "INSCRIÇÃO ESTADUAL"
                vPos.Y = vTop + (15.78 * gCen2Pix_PDF)
                vPos.X = vLeft + (16.92 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "QUANTIDADE"
                vPos.Y = vTop + (16.63 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "ESPECIE"
                vPos.Y = vTop + (16.63 * gCen2Pix_PDF)
                vPos.X = vLeft + (3.2 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "MARCA"
                vPos.Y = vTop + (16.63 * gCen2Pix_PDF)
                vPos.X = vLeft + (6.25 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "NÚMERO"
                vPos.Y = vTop + (16.63 * gCen2Pix_PDF)
                vPos.X = vLeft + (9.3 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "PESO BRUTO"
                vPos.Y = vTop + (16.63 * gCen2Pix_PDF)
                vPos.X = vLeft + (14.13 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vTexto = "PESO LÍQUIDO"
                vPos.Y = vTop + (16.63 * gCen2Pix_PDF)
                vPos.X = vLeft + (17.56 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)


            End If

            '--------------------------------------------------------------------------------
            ' Descricao dos Produtos/Servicos   [inicio]
            Dim vTopFixPrd As Single = 0

            ' Top of the product table: 17.85 on the first page, below the carrier block, or 8.58
            ' on additional pages, right under the header.
            If vFlaPagAdi = False Then
                vTopFixPrd = 17.85
            Else
                vTopFixPrd = 8.58
            End If

            vY1 = CInt(vTop + (vTopFixPrd * gCen2Pix_PDF))
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            ' The table header is 0.45 tall; the rule at +0.23, from the rate column to the right
            ' edge, splits that column so the ICMS and IPI rate captions sit under a shared
            ' ALIQUOTAS caption.
            vY1 = CInt(vTop + ((vTopFixPrd + 0.45) * gCen2Pix_PDF))
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            ' Linha das Aliquotas
            vY1 = CInt(vTop + ((vTopFixPrd + 0.23) * gCen2Pix_PDF))
            ' mnPrtIniAIc and the other mnPrtIni values are added to vLeft unscaled, so they are
            ' taken as drawing units already, unlike the literal offsets multiplied by
            ' gCen2Pix_PDF.
            vX1 = CInt(vLeft + mnPrtIniAIc)
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            ' Linha de baixo do quadro de produtos
            vY1 = CInt(vTop + (mnBotQuadProd * gCen2Pix_PDF))
            ' mnBotQuadProd is a layout offset scaled like the literals; it sets where the table's
            ' bottom rule and side borders end.
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX2, vY1)

            ' Coluna - Vertical Esquerda
            vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (vTopFixPrd * gCen2Pix_PDF))
            vY2 = CInt(vTop + (mnBotQuadProd * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            ' Colunas do cabeçalho
            vY1 = CInt(vTop + (vTopFixPrd * gCen2Pix_PDF))
            vY2 = CInt(vTop + ((vTopFixPrd + 0.45) * gCen2Pix_PDF))

            ' Column dividers stop at the header's bottom (+0.45), so the item area below has no
            ' vertical rules in this mask.
            vX1 = CInt(vLeft + mnPrtIniVDe)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniCFi)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniCst)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniCfo)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniUND)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniQtd)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniVUn)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniVTo)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniBIc)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniIcm)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniVIP)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            vX1 = CInt(vLeft + mnPrtIniAIc)
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            ' The divider between the two rate columns starts at +0.23, below the ALIQUOTAS
            ' caption that spans both.
            vX1 = CInt(vLeft + mnPrtIniAIp)
            vY1 = CInt(vTop + ((vTopFixPrd + 0.23) * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            ' Coluna - Vertical Direita
            vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
            vY1 = CInt(vTop + (vTopFixPrd * gCen2Pix_PDF))
            vY2 = CInt(vTop + (mnBotQuadProd * gCen2Pix_PDF))
            e.DrawLine(vCor, vX1, vY1, vX1, vY2)

            '--------------------------------------------------------------------------------
            ' Cabeçalho dos produtos
            vFont = New XFont("Arial", 6, XFontStyle.Bold)
            vTexto = "DADOS DOS PRODUTOS"
            vPos.Y = vTop + ((vTopFixPrd - 0.32) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniVDe + (0.03 * gCen2Pix_PDF)
            vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vFont = New XFont("Arial", 5, XFontStyle.Regular)
            ' Each column caption sits 0.1 below the table top and 0.03 right of its divider; the
            ' first column starts from the left border at 0.25.
            vTexto = "COD.PROD."
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "DESCRIÇÃO DOS PRODUTOS/SERVIÇOS"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniVDe + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vFont = New XFont("Arial", 5, XFontStyle.Bold)
            vTexto = "NCM/SH"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniCFi + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vFont = New XFont("Arial", 5, XFontStyle.Regular)
            vTexto = "CST"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniCst + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vFont = New XFont("Arial", 5, XFontStyle.Regular)
            vTexto = "CFOP"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniCfo + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "UNID"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniUND + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "QUANT"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniQtd + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "VALOR UNIT"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniVUn + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "VALOR TOTAL"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniVTo + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "B.CALC.ICMS"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniBIc + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "VALOR ICMS"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniIcm + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "VALOR IPI"
            vPos.Y = vTop + ((vTopFixPrd + 0.1) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniVIP + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vFont = New XFont("Arial", 5, XFontStyle.Bold)
            vTexto = "ALIQUOTAS"
            ' ALIQUOTAS is placed in the upper half of the split rate column (+0.02), ICMS and IPI
            ' in the lower half (+0.25).
            vPos.Y = vTop + ((vTopFixPrd + 0.02) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniAIc + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "ICMS"
            vPos.Y = vTop + ((vTopFixPrd + 0.25) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniAIc + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vTexto = "IPI"
            vPos.Y = vTop + ((vTopFixPrd + 0.25) * gCen2Pix_PDF)
            vPos.X = vLeft + mnPrtIniAIp + (0.03 * gCen2Pix_PDF)
            gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

            vFont = New XFont("Arial", 5, XFontStyle.Regular)

            '--------------------------------------------------------------------------------
            ' Dados Adicionais - somente na primeira pagina
            If vFlaPagAdi = False Then

                ' Additional-data box on the first page only, from 25.33 down to the page-derived
                ' bottom vMaxHeigh. With mnContig the top and bottom rules stop at 13.17, the
                ' right border is left out and RESERVADO AO FISCO is not printed, so only the left
                ' part is boxed.
                If Not mnContig Then
                    vY1 = CInt(vTop + (25.33 * gCen2Pix_PDF))
                    vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                    vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                    ' Bottom rule at vTop plus the page height minus 0.5 scaled units, as worked
                    ' out for vMaxHeigh.
                    vY1 = CInt(vTop + (vMaxHeigh * gCen2Pix_PDF))
                    vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                    vX2 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX2, vY1)
                Else
                    vY1 = CInt(vTop + (25.33 * gCen2Pix_PDF))
                    vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                    vX2 = CInt(vLeft + (13.17 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX2, vY1)

                    vY1 = CInt(vTop + (vMaxHeigh * gCen2Pix_PDF))
                    vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                    vX2 = CInt(vLeft + (13.17 * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX2, vY1)
                End If

                vX1 = CInt(vLeft + (0.25 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (25.33 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (vMaxHeigh * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                ' The divider at 13.17 is drawn in both modes; in contingency it acts as the box's
                ' right edge.
                vX1 = CInt(vLeft + (13.17 * gCen2Pix_PDF))
                vY1 = CInt(vTop + (25.33 * gCen2Pix_PDF))
                vY2 = CInt(vTop + (vMaxHeigh * gCen2Pix_PDF))
                e.DrawLine(vCor, vX1, vY1, vX1, vY2)

                If Not mnContig Then
                    vX1 = CInt(vLeft + (20.1 * gCen2Pix_PDF))
                    vY1 = CInt(vTop + (25.33 * gCen2Pix_PDF))
                    vY2 = CInt(vTop + (vMaxHeigh * gCen2Pix_PDF))
                    e.DrawLine(vCor, vX1, vY1, vX1, vY2)
                End If

                vFont = New XFont("Arial", 6, XFontStyle.Bold)
                vTexto = "DADOS ADICIONAIS"
                vPos.Y = vTop + (24.99 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                vFont = New XFont("Arial", 5, XFontStyle.Regular)
                vTexto = "INFORMAÇÕES COMPLEMENTARES"
                vPos.Y = vTop + (25.36 * gCen2Pix_PDF)
                vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)

                If Not mnContig Then
                    vFont = New XFont("Arial", 5, XFontStyle.Regular)
                    vTexto = "RESERVADO AO FISCO"
                    vPos.Y = vTop + (25.36 * gCen2Pix_PDF)
                    vPos.X = vLeft + (13.2 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Black, "L", e)
                End If

                ' When this flag is 1, a gray italic credit line is printed 29.16 below vTop: one
                ' text left-aligned at 0.28 and another right-aligned so it ends at the frame's
                ' right edge.
                If mnFlaPrtSYDEVIK = 1 Then
                    vFont = New XFont("Tahoma", 6, XFontStyle.Italic)
                    vTexto = "SYDEVIK - Emissor de NFe"
                    vPos.Y = vTop + (29.16 * gCen2Pix_PDF)
                    vPos.X = vLeft + (0.28 * gCen2Pix_PDF)
                    gfunPrintTexto_PDF(vTexto, vPos, 15.28 * gCen2Pix_PDF, vFont, Brushes.Gray, "L", e)

                    vTexto = "www.sydevik.example"
                    vPos.X = vLeft + (20.1 * gCen2Pix_PDF)
                    ' With width 0 nothing is wrapped and right alignment computes X = base minus
                    ' text width, so the text ends at 20.1. Example: base 402 and a text 60 wide
                    ' start the text at 342.
                    gfunPrintTexto_PDF(vTexto, vPos, 0, vFont, Brushes.Gray, "R", e)
                End If

            End If

        End If

    End Sub

#End Region


End Module
