Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Partial Module modGLNew
    ''' <summary>
    ''' Module-level counter that names the temporary .bmp files. It is incremented after each
    ''' picture is exported and never reset, so files from successive calls get distinct names.
    ''' </summary>
    Private BitmapCounter As Int32
    ''' <summary>
    ''' The control is used both for its Rtf string and, for pictures, by moving its selection and
    ''' copying to the clipboard. It must therefore be a live control with a Parent, and its
    ''' selection changes as a side effect.
    ''' </summary>
    Public Function gFunConvertRTF2HTML(ByVal vRTFTextBox As RichTextBox) As String
        Dim TestRTF As String = vRTFTextBox.Rtf
        Dim tempHTML As String
        'Preencher primeiro todos os caracteres com acentos
        Do While InStr(TestRTF, "\'") > 0
            ' Each \'hh escape becomes the character with that hex code; for example, \'41 becomes
            ' Chr(&H41). InStr is evaluated again on every pass, so the loop ends once no escape
            ' remains.
            TestRTF = Mid(TestRTF, 1, InStr(TestRTF, "\'") - 1) & Chr(CInt("&H" & Mid(TestRTF, InStr(TestRTF, "\'") + 2, 2))) & Mid(TestRTF, InStr(TestRTF, "\'") + 4)
        Loop

        ' Collects CSS rules. Each entry is written one slot below a freshly grown upper bound, so
        ' the last slot is always empty and the emit loop stops at UBound - 1.
        Dim newstyle(0) As String
        'Pegar todas as fonts e salvar em uma array
        Dim i As Integer
        Dim pos As Integer = InStr(TestRTF, "{\fonttbl")
        Dim pos2 As Integer
        If pos > 0 Then
            Dim aux3 As String = Mid$(TestRTF, InStr(TestRTF, "{\fonttbl") + Len("{\fonttbl"))
            Dim aux5 As Integer = Len(aux3)
            For i = 1 To aux5
                If Mid$(aux3, i, 1) = "{" Then
                    ReDim Preserve newstyle(UBound(newstyle) + 1)
                    'Pegar o número do font e guardar na array
                    Dim aux As String = Mid(aux3, i + 2)
                    ' The font number is the text after "{\" up to the next backslash; for
                    ' example, "{\f0\fnil..." yields "f0". This makes the class ".f0" match the
                    ' tagName later set by the \f0 control word.
                    aux = Mid(aux, 1, InStr(aux, "\") - 1)
                    newstyle(UBound(newstyle) - 1) = "." & aux & "{font-family: "
                    'Pegar o nome do font
                    aux = Mid(aux3, i + 2)
                    ' The font name is the text after the space that follows \fcharsetN, up to and
                    ' including the semicolon. For example, "\fcharset0 Arial;" gives "Arial;",
                    ' and the rule becomes ".f0{font-family: Arial;}".
                    aux = Mid(aux, InStr(aux, "\fcharset") + Len("\fcharset"))
                    aux = Mid(aux, InStr(aux, " ") + 1)
                    aux = Mid(aux, 1, InStr(aux, ";"))
                    newstyle(UBound(newstyle) - 1) = newstyle(UBound(newstyle) - 1) & aux & "}"
                    'Ir para o próximo
                    i = i + InStr(Mid$(aux3, i + 1), "}")
                ElseIf Mid$(aux3, i, 1) = "}" Then
                    ' A bare closing brace at this level is the end of the font table.
                    Exit For
                End If
            Next
            pos2 = i
            ' aux3 starts Len("{\fonttbl") characters after pos, and pos2 is the index of the
            ' table's closing brace within aux3. The text therefore now starts just after the font
            ' table, and everything before it is discarded as well.
            TestRTF = Mid(TestRTF, pos + pos2 + Len("{\fonttbl"))
        End If

        'Pegar todas as cores e salvar em uma array
        Dim pos5 As Integer = InStr(TestRTF, "{\colortbl")
        If pos5 > 0 Then
            ' Takes the color table only up to its first closing brace; the entries are separated
            ' by semicolons.
            Dim aux4 As String = Mid(TestRTF, InStr(TestRTF, "{\colortbl"))
            aux4 = Mid(aux4, 1, InStr(aux4, "}"))
            Dim aux6 As Integer = Len(aux4)
            ' The While loop ends only if gFunPegaPalDelimitado removes each returned entry from
            ' aux4. This first call drops the leading default entry, so counter 1 lines up with
            ' the \cf1 control word.
            Dim nextcolor As String = gFunPegaPalDelimitado(aux4, ";")
            Dim counter As Integer = 1
            While InStr(aux4, ";") > 0
                nextcolor = gFunPegaPalDelimitado(aux4, ";")
                ' Each component becomes two hex digits: "\red255\green0\blue128" gives "FF", "00"
                ' and "80", which make "#FF0080".
                Dim aux As String = Mid(nextcolor, InStr(nextcolor, "\red") + Len("\red"))
                aux = Mid(aux, 1, InStr(aux, "\") - 1)
                aux = Hex(Val(aux))
                If Len(aux) = 1 Then aux = "0" & aux
                Dim aux2 As String = Mid(nextcolor, InStr(nextcolor, "\green") + Len("\green"))
                aux2 = Mid(aux2, 1, InStr(aux2, "\") - 1)
                aux2 = Hex(Val(aux2))
                If Len(aux2) = 1 Then aux2 = "0" & aux2
                Dim aux3 As String = Mid(nextcolor, InStr(nextcolor, "\blue") + Len("\blue"))
                ' Blue is the last component of an entry, so a following backslash may be absent.
                If InStr(aux3, "\") > 0 Then aux3 = Mid(aux3, 1, InStr(aux3, "\") - 1)
                aux3 = Hex(Val(aux3))
                If Len(aux3) = 1 Then aux3 = "0" & aux3
                ReDim Preserve newstyle(UBound(newstyle) + 1)
                ' Every color yields both a .cfN text rule and a .highlightN background rule with
                ' the same value, because the class names later come straight from the \cfN and
                ' \highlightN words.
                newstyle(UBound(newstyle) - 1) = ".cf" & Trim(counter) & "{color: #" & aux & aux2 & aux3 & ";}"
                ReDim Preserve newstyle(UBound(newstyle) + 1)
                newstyle(UBound(newstyle) - 1) = ".highlight" & Trim(counter) & "{background-color: #" & aux & aux2 & aux3 & ";}"
                counter = counter + 1
            End While
            ' aux6 is the length of the color table through its closing brace, so the remaining
            ' text starts right after the table.
            TestRTF = Mid(TestRTF, pos5 + aux6)
        End If

        tempHTML = ""
        tempHTML = tempHTML + "<!DOCTYPE html>"
        tempHTML = tempHTML + "<html>"
        tempHTML = tempHTML + "<head>"
        tempHTML = tempHTML + "<style>"
        For i = 0 To UBound(newstyle) - 1
            tempHTML = tempHTML + newstyle(i)
        Next
        tempHTML = tempHTML + "</style>"
        tempHTML = tempHTML + "</head>"
        tempHTML = tempHTML + "<body>"

        ' Grande parte da técnica aqui utilizada baseia-se em "STATES".  Desta forma, existem algumas variaveis abaixo
        ' que indicam o estado atual do RTF.
        Dim tagFont As String = "" ' Indica o font atual (se for ZERO, vai indicar ZERO)
        Dim tagFontSize As String = "" ' Indica o tamanho do font
        Dim tagFontColor As String = ""
        Dim tagBold As String = ""
        Dim tagItalic As String = ""
        Dim tagUnderline As String = ""
        Dim tagCenter As String = ""
        Dim tagHighligt As String = ""

        Dim tagPictureHtml As String = ""

        ' Position in the control's plain text just past the last object found. Each picture group
        ' searches onward from here, so pictures are matched to embedded objects in order.
        Dim lastTextClose As Int32 = 0


        ' The *Opened flags track which elements are currently open in the output.
        ' startAlignement, tagTextOpened and tagListOpened request that a span, a paragraph or a
        ' list be opened at the next qualifying space.
        Dim tagFontOpened As Boolean = False
        Dim tagPOpened As Boolean = False
        Dim tagULOpened As Boolean = False
        Dim tagTextOpened As Boolean = False
        Dim startAlignement As Boolean = False
        Dim tagListOpened As Boolean = False

        TestRTF = Trim(TestRTF)

        ' Walks the RTF after both tables. The last three characters are never examined.
        For i = 1 To Len(TestRTF) - 3 ' For por Caracteres

            ' O primeiro passo eh pegar todos os caracteres ESPECIAIS, como \{ que representam { somente,  pois { é usado no RTF para indicar comandos!

            If Mid$(TestRTF, i, 2) = "\}" Then
                tempHTML = tempHTML & "}"
                ' An escape pair uses two characters; this extra step plus the For step skips the
                ' escaped symbol.
                i = i + 1
            ElseIf Mid$(TestRTF, i, 2) = "\\" Then
                tempHTML = tempHTML & "\"
                i = i + 1
            ElseIf Mid$(TestRTF, i, 2) = "\{" Then
                tempHTML = tempHTML & "{"
                i = i + 1
            ElseIf Mid$(TestRTF, i, 6) = "{\pict" Or Mid$(TestRTF, i, 8) = "{\object" Then
                ' pegue o comando completo
                Dim aComando As String = gFunPegaComando(Mid$(TestRTF, i))
                Dim j As Int32

                ' bug ao colar figura já no final do texto.
                For j = lastTextClose To vRTFTextBox.TextLength - 1

                    vRTFTextBox.SelectionStart = j
                    vRTFTextBox.SelectionLength = 1
                    If vRTFTextBox.SelectionType = RichTextBoxSelectionTypes.Object Then
                        vRTFTextBox.Copy()
                        vRTFTextBox.SelectionLength = 0
                        Dim SelectionEnd As Int32 = vRTFTextBox.Text.Length

                        ' The clipboard is opened with the parent's window handle, and
                        ' CloseClipboard runs in Finally, so it is released even when the export
                        ' fails.
                        If OpenClipboard(vRTFTextBox.Parent.Handle) Then

                            Try

                                Dim tmpPath As String = Path.GetTempPath
                                Dim FileName As String =
                                    tmpPath & "MF" & Trim(BitmapCounter.ToString) & ".bmp"

                                ' The enhanced metafile is saved as a BMP in the temp folder,
                                ' reloaded as a Bitmap and re-encoded to JPEG in memory to build
                                ' the data URI. Any exception is swallowed, so that picture is
                                ' simply left out.
                                Using metafile1 As New Metafile(GetClipboardData(CF_ENHMETAFILE), True)
                                    metafile1.Save(FileName, ImageFormat.Bmp)
                                End Using

                                Using objPicture As New PictureBox
                                    objPicture.Image = New Bitmap(FileName)

                                    Using ms As New MemoryStream
                                        objPicture.Image.Save(ms, ImageFormat.Jpeg)
                                        Dim bytes As Byte() = ms.ToArray
                                        Dim base64 As String = Convert.ToBase64String(bytes)
                                        tempHTML = tempHTML + "<img src=""data:image/jpeg;base64," + base64 + """>"
                                    End Using
                                    objPicture.Image.Dispose()
                                End Using

                                BitmapCounter += 1
                            Catch ex As Exception
                            Finally
                                CloseClipboard()
                            End Try
                        End If
                        ' Advances past the object even if the clipboard could not be opened, so
                        ' the same object is never matched twice.
                        lastTextClose = j + 1
                        Exit For
                    End If
                Next
                ' Subtracts one because the For statement adds one, leaving i just after the
                ' group's closing brace.
                i = i + Len(aComando) - 1

            ElseIf Mid$(TestRTF, i, 1) = "\" Then

                Dim tagParagraphOpen As Boolean = False ' Quer dizer que abriu uma TAG de paragrafo.
                Dim tagTextOpen As Boolean = False
                Dim tagULOpen As Boolean = False

                ' The control word runs from after the backslash up to the first space, backslash,
                ' brace or CRLF; for example, "\fs24 Hi" gives "fs24". After i advances by its
                ' length, the next character is the delimiter, and a space there can open the
                ' pending span without being copied to the output.
                Dim tagName As String = Mid$(TestRTF, i + 1)
                If InStr(tagName, " ") > 0 Then tagName = Mid$(tagName, 1, InStr(tagName, " ") - 1)
                If InStr(tagName, "\") > 0 Then tagName = Mid$(tagName, 1, InStr(tagName, "\") - 1)
                If InStr(tagName, "{") > 0 Then tagName = Mid$(tagName, 1, InStr(tagName, "{") - 1)
                If InStr(tagName, vbCrLf) > 0 Then tagName = Mid$(tagName, 1, InStr(tagName, vbCrLf) - 1)

                i = i + Len(tagName)

                ' The order of tests matters. For "fs24", the second character "s" is not numeric,
                ' so it falls through to the size test. \cf0 and \highlight0 are tested before the
                ' general numbered forms.
                If Mid$(tagName, 1, 1) = "f" And IsNumeric(Mid$(tagName, 2, 1)) Then
                    tagFont = tagName
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Mid$(tagName, 1, 2) = "fs" And IsNumeric(Mid$(tagName, 3, 1)) Then
                    ' RTF sizes are in half-points: fs24 gives 24 / 2 = 12, which becomes
                    ' "font-size: 12pt;".
                    tagFontSize = "font-size: " + Trim(Str(Val(CDbl(Mid$(tagName, 3)) / 2))) + "pt;"
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Mid$(tagName, 1, 2) = "cf" And Mid$(tagName, 3, 1) = "0" Then
                    ' \cf0 selects the default color, so the color class is dropped rather than
                    ' set to "cf0".
                    tagFontColor = ""
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Mid$(tagName, 1, 2) = "cf" And IsNumeric(Mid$(tagName, 3, 1)) Then
                    tagFontColor = tagName
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Mid$(tagName, 1, 9) = "highlight" And Mid$(tagName, 10, 1) = "0" Then
                    tagHighligt = ""
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Mid$(tagName, 1, 9) = "highlight" And IsNumeric(Mid$(tagName, 10, 1)) Then
                    tagHighligt = tagName
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Mid$(tagName, 1, 2) = "li" And IsNumeric(Mid$(tagName, 3, 1)) Then
                    Dim tagLIValue As String = Trim(Mid$(tagName, 3))
                    tagListOpened = True
                    tagParagraphOpen = True
                    tagTextOpen = True
                    startAlignement = True ' Ira ficar aberto a partir de agora.
                ElseIf Trim(tagName) = "b" Then
                    tagBold = "font-weight: bold;"
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Trim(tagName) = "b0" Then
                    tagBold = ""
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Trim(tagName) = "i" Then
                    tagItalic = "font-style: italic;"
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Trim(tagName) = "i0" Then
                    tagItalic = ""
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Trim(tagName) = "ul" Then
                    tagUnderline = "text-decoration: underline;"
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Trim(tagName) = "ulnone" Then
                    tagUnderline = ""
                    tagTextOpen = True
                    startAlignement = True
                ElseIf Trim(tagName) = "qc" Then
                    ' The align attribute is placed on both the next paragraph and its span.
                    ' tagTextOpened makes the next trigger space open a new p.
                    tagCenter = "align=""center"""
                    tagParagraphOpen = True
                    tagTextOpen = True
                    startAlignement = True
                    tagTextOpened = True
                ElseIf Trim(tagName) = "qr" Then
                    tagCenter = "align=""right"""
                    tagParagraphOpen = True
                    tagTextOpen = True
                    startAlignement = True
                    tagTextOpened = True
                ElseIf Trim(tagName) = "pard" Then ' Indica o fechamento da TAG de paragrafo.
                    tagCenter = ""
                    tagULOpen = True
                    tagParagraphOpen = True
                    tagTextOpen = True
                    startAlignement = True
                    tagTextOpened = True
                ElseIf Trim(tagName) = "par" Then
                    If tagULOpened Then tempHTML = tempHTML & "</li>"
                    tempHTML = tempHTML + "<br />"
                    startAlignement = False
                End If


                ' Closing happens after the state has been updated, so the span opened at the next
                ' space carries all the current attributes. Each formatting word therefore closes
                ' the previous span.
                If tagFontOpened And tagTextOpen Then
                    tempHTML = tempHTML + "</span>"
                    tagFontOpened = False
                End If

                If tagPOpened And tagParagraphOpen Then
                    tempHTML = tempHTML + "</p>"
                    tagPOpened = False
                End If

                If tagULOpened And tagULOpen Then
                    tempHTML = tempHTML + "</ul>"
                    tagULOpened = False
                End If

            ElseIf Mid$(TestRTF, i, 1) = " " And (startAlignement Or tagTextOpened Or tagListOpened) Then
                If tagListOpened Then
                    tempHTML = tempHTML + "<ul><li>"
                    tagULOpened = True
                    tagListOpened = False
                End If

                If tagTextOpened Then
                    Dim tagP As String = ""
                    tagP = "<p " + Trim(tagCenter) + " >"
                    tempHTML = tempHTML + tagP
                    tagPOpened = True
                End If

                Dim tagTextHTML As String = ""
                ' With \f0, \cf1, \fs24 and \b set, this yields a span with class "f0 cf1" and
                ' style "font-size: 12pt; font-weight: bold;". Trim removes only the outer spaces
                ' left by empty values.
                tagTextHTML = "<span " + Trim(tagCenter) + " class=" + """" & Trim(tagFont + " " + tagFontColor + " " + tagHighligt) & """" + " style=" + """" & Trim(tagFontSize + " " + tagBold + " " + tagItalic + " " + tagUnderline) & """>"
                tempHTML = tempHTML + tagTextHTML
                tagFontOpened = True
                startAlignement = False
                tagTextOpened = False
            Else
                ' Every other character, including line breaks inside the RTF, is copied with &, <
                ' and > escaped.
                tempHTML = tempHTML + Mid$(TestRTF, i, 1).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
            End If


        Next

        ' Verifica se ficou aberto

        If tagFontOpened Then tempHTML = tempHTML + "</span>"
        ' Closes a span or paragraph that is still open when the text ends.
        If tagPOpened Then tempHTML = tempHTML + "</p>"

        tempHTML = tempHTML + "</body></html>"

        TestRTF = tempHTML

        Return TestRTF
    End Function
    ''' <summary>
    ''' Returns vTexto up to and including the brace that balances the first opening brace; for
    ''' example, "{\pict{\x}ab}cd" gives "{\pict{\x}ab}". If no brace balances, the loop ends with
    ''' Pos = Len + 1 and the whole string is returned.
    ''' </summary>
    Public Function gFunPegaComando(ByVal vTexto As String) As String

        ' Esta funcao vai retornar o primeiro comando depois de um "\"

        Dim tem As Integer = 0
        Dim Pos As Integer

        For Pos = 1 To Len(vTexto)
            If Mid(vTexto, Pos, 1) = "{" Then
                tem = tem + 1
            ElseIf Mid(vTexto, Pos, 1) = "}" Then
                tem = tem - 1
                If tem = 0 Then
                    Exit For
                End If
            End If
        Next

        Return Mid$(vTexto, 1, Pos)

    End Function
    ''' <summary>
    ''' Turns hex text into bytes, two digits per byte, skipping whitespace; for example, "0AFF"
    ''' gives {&amp;H0A, &amp;HFF}. The array size comes from the raw length including whitespace,
    ''' so unfilled trailing bytes stay zero. Byte.Parse throws on characters that are not hex.
    ''' </summary>
    Public Function ToBinary(imageDataHex As String) As Byte()
        If imageDataHex Is Nothing Then _
           Throw New ArgumentNullException("imageDataHex")
        Dim length As Int32 = imageDataHex.Length
        Dim hexLength As Int32 = length / 2
        Dim resultData(hexLength - 1) As Byte
        Dim hexBuffer As New Text.StringBuilder(2)
        Dim resultIndex As Int32 = 0
        For i As Int32 = 0 To length - 1
            Dim currentChar As Char = imageDataHex(i)
            If Char.IsWhiteSpace(currentChar) Then Continue For
            hexBuffer.Append(imageDataHex(i))
            If hexBuffer.Length = 2 Then
                resultData(resultIndex) = Byte.Parse(hexBuffer.ToString, _
                                      System.Globalization.NumberStyles.HexNumber)
                resultIndex += 1
                hexBuffer.Remove(0, 2)
            End If
        Next
        Return resultData
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty string. Decoding errors are shown in a message box and also
    ''' lead to Nothing. A decoded image is additionally saved as a JPEG in a fixed folder.
    ''' </summary>
    Private Function GetImageFromBase64(ByVal Base64String) As Bitmap
        Dim ByteData() As Byte
        Dim ObjBitmap As Bitmap
        Try

            If String.Empty <> Base64String Then
                ByteData = Convert.FromBase64String(Base64String)
                Using ms As New System.IO.MemoryStream(ByteData)
                    Using img As Image = Image.FromStream(ms)
                        ' The image is copied into a new Bitmap because an image from
                        ' Image.FromStream needs its stream, and both the stream and the original
                        ' are disposed here.
                        ObjBitmap = New Bitmap(img)
                    End Using
                    If Not IsNothing(ObjBitmap) Then
                        If Not System.IO.Directory.Exists("c:\Base64ImageViwer") Then
                            System.IO.Directory.CreateDirectory("c:\Base64ImageViwer")
                        End If
                        ObjBitmap.Save("c:\Base64ImageViwer\TempImg.jpg", Drawing.Imaging.ImageFormat.Jpeg)
                    End If
                End Using
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
        Return ObjBitmap
    End Function

    Public Function gFunGeraSenhaDia(ByVal vData As Date, ByVal vCodLoja As String, Optional ByVal vTipo As Integer = 0) As String
        ' With vbSunday, Sunday is 1 and Saturday is 7. The remapping below gives Monday 0 through
        ' Saturday 5 and Sunday 6.
        Dim vDiaSemana As Integer = DatePart(DateInterval.Weekday, vData, vbSunday)
        Dim dataini As Date, dataFim As Date

        If vDiaSemana = 1 Then
            vDiaSemana = 6
        Else
            vDiaSemana = vDiaSemana - 2
        End If

        ' With "S", the period is the Monday-to-Sunday week containing vData; a Wednesday (index
        ' 2) goes back two days to Monday. Otherwise, Friday to Sunday share one period starting
        ' on Friday, and Monday to Thursday each stand alone.
        If gParPerSenhaLoja = "S" Then
            dataini = DateAdd(DateInterval.Day, -vDiaSemana, vData)
            dataFim = DateAdd(DateInterval.Day, 6, dataini)
        Else
            If vDiaSemana >= 4 Then
                dataini = DateAdd(DateInterval.Day, 4 - vDiaSemana, vData)
                dataFim = DateAdd(DateInterval.Day, 2, dataini)
            Else
                dataini = vData
                dataFim = vData
            End If
        End If


        ' Three base-62 digits: start day, start month plus the group number, and end day. Friday
        ' the 13th of March with group 0 gives "D", "3" and "F". Every date in the same period
        ' produces the same text and so the same password.
        Dim xTexto As String = gFunHexbase82(dataini.Day) + gFunHexbase82(dataini.Month + Val(gParGrupoEmp)) + gFunHexbase82(dataFim.Day)

        ' vTipo 0 selects one key string and any other value selects the second.
        If vTipo = 0 Then
            Return Crypt(xTexto, "CHAVE_SENHA_DIA_0")
        Else
            Return Crypt(xTexto, "CHAVE_SENHA_DIA_1")
        End If

        ' Encriptar a senha com a senha representando o dia (Numero do dia + Numero do mes + Fator da empresa)
    End Function

    ''' <summary>
    ''' Encodes 0 to 61 as one character: 0–9 become digits, 10–35 become A–Z and 36–61 become a–z.
    ''' For example, 31 gives "V" and 40 gives "e".
    ''' </summary>
    Public Function gFunHexbase82(ByVal vNum As Integer) As String

        If vNum < 10 Then
            gFunHexbase82 = Trim(vNum)
        ElseIf vNum >= 10 And vNum < 36 Then
            gFunHexbase82 = Chr((Asc("A") + vNum) - 10)
        ElseIf vNum >= 36 And vNum < 62 Then
            gFunHexbase82 = Chr((Asc("a") + vNum) - 36)
        End If

    End Function

    ''' <summary>
    ''' Keeps the last word that is not the first word, is longer than two characters, has no digit
    ''' and is not contained in NoConsider, and capitalizes it. For example, "ana da silva neto"
    ''' gives "Silva".
    ''' </summary>
    Public Function mPegaSobreNome(ByVal vNome As String) As String
        Dim NoConsider As String = "Junior;Neto;Filho;Segundo;Arquivo;-Arquivo"
        Dim sNome As String = ""
        Dim vSobreNome As String = Trim(vNome)
        Dim aNome As String
        Dim Primeiro As Boolean = True

        ' The loop expects repeated calls to return successive words from vSobreNome and an empty
        ' string at the end.
        aNome = gFunPegaPalDelimitado(vSobreNome, " ")

        Do While aNome <> ""

            ' The exclusion test is a case-insensitive substring search on the whole list, so any
            ' word contained in it, such as "Net", is skipped too.
            If Len(Trim(aNome)) > 2 And InStr(UCase(NoConsider), UCase(aNome)) = 0 And Not gFunHasNumber(aNome) And Not Primeiro Then
                sNome = Trim(aNome)
                sNome = LCase(sNome)
                Mid$(sNome, 1, 1) = UCase(Mid(sNome, 1, 1))
            End If

            Primeiro = False
            aNome = gFunPegaPalDelimitado(vSobreNome, " ")
        Loop

        Return Trim(sNome)

    End Function


    ''' <summary>
    ''' Returns True as soon as one character is an ASCII digit; a blank or whitespace-only string
    ''' gives False.
    ''' </summary>
    Public Function gFunHasNumber(ByVal vTexto As String) As Boolean
        If Trim(vTexto) = "" Then
            gFunHasNumber = False
            Exit Function
        End If
        Dim x As Integer
        For x = 1 To Len(vTexto)
            If InStr("0123456789", Mid(vTexto, x, 1)) > 0 Then
                gFunHasNumber = True
                Exit Function
            End If
        Next
        gFunHasNumber = False
    End Function


    Function gFunMailValido(ByVal emailAddress As String) As Boolean

        Dim pattern As String =
            "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"

        ' A Nothing argument makes Regex.Match throw, so it is reported as invalid through the
        ' Catch block.
        Try
            Dim emailAddressMatch As Match = Regex.Match(emailAddress, pattern)
            If emailAddressMatch.Success Then
                gFunMailValido = True
            Else
                gFunMailValido = False
            End If
        Catch ex As Exception
            ' Error validating e-mail address
            gFunMailValido = False
        End Try

    End Function

    Public Function gFunConvUnicode(ByVal vFrase As String) As String
        Dim frase As String = vFrase

        Dim sArray As String() = Regex.Split(frase, "\\u([a-fA-F\d]{4})")
        Dim resultado As String = ""
        Dim indice As Integer = 0

        For Each s As String In sArray
            Try
                If indice Mod 2 = 1 AndAlso s.Length = 4 Then
                    Dim simbolo As Char = ChrW(Convert.ToUInt16(s, 16))
                    resultado += simbolo
                Else
                    resultado += s
                End If
            Catch ex As Exception
                ' If a conversion fails, the piece is kept unchanged so that no text is lost.
                resultado += s
            End Try
            indice += 1
        Next
        Return resultado
    End Function


End Module
