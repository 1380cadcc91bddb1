Option Compare Text

Module modPrint
    ''' <summary>
    ''' Returns the printed height of vTexto as the sum of MeasureString heights of each
    ''' CRLF-separated line after wrapping. Empty text gives 0, and with vTruncate only the height
    ''' of the first line is returned.
    ''' </summary>
    Public Function gfunGetHeight(vTexto As String, vWidth As Integer, vFont As Font, vBrush As Brush, vAlign As String, e As System.Drawing.Printing.PrintPageEventArgs, Optional vTruncate As Boolean = False) As Single
        'FUNCAO RESPONSAVEL POR CARREGAR NA VARIAVEL GHEIGHT O TAMANHO DO TEXTO
        'INPUT(S) DA FUNCAO
        'vTexto - TEXTO QUE SERA IMPRESSO
        'vWidth - PARAMETRO DE DELIMITAR O QUANTIDADE DE CARACTERES POR LINHA
        'VFont  - PARAMETRO QUE RECEBE A FONTE UTILIZADA NA IMPRSSAO 
        'vBrush - PARAMETRO QUE RECEBE A COR DA FONTE UTILIZADA NA IMPRSSAO
        'VAlign - PARAMETRO RESPONSAVEL POR TRATAR A QUANILDADE DE LINHA DO TEXTO,
        'o padrao e zero, porem carregar um parametro 'TRUNCAR' caso seja 1 retorna o tamanho de uma única linha
        Dim funxTexto As String
        funxTexto = vTexto

        Dim funxSubTexto As String
        Dim funSizeF As New SizeF
        Dim vTamY As Single

        funSizeF = New SizeF

        vTamY = 0

        'VERIFICAR SE A QUEBRA DE TEXTO SERA NECESSARIA
        If vWidth <> 0 Then
            ' A vWidth of 0 means no wrapping, so lines are split only at existing CRLF pairs.
            funxTexto = mSubQuebraTexto(funxTexto, vWidth, vFont, e)
        End If

        Do While funxTexto <> ""
            If InStr(funxTexto, vbCr & vbLf) > 0 Then
                funxSubTexto = Mid(funxTexto, 1, InStr(funxTexto, vbCr & vbLf) - 1)
                ' The + 2 skips both CR and LF, so the next pass starts on the following line.
                funxTexto = Mid(funxTexto, InStr(funxTexto, vbCr & vbLf) + 2)
            Else
                funxSubTexto = funxTexto
                funxTexto = ""
            End If
            'CARREGA PARA DESCOBRIR O AS CONFIGURACOES DA LINHA QUE QUER RETORNAR
            funSizeF = e.Graphics.MeasureString(funxSubTexto, vFont)

            'INCREMENTA O VTAMY COM O LENGHT DA FONTE, ACERTA ESPAÇAMENTO ENTRE AS LINHAS
            vTamY = vTamY + funSizeF.Height

            If vTruncate = True Then
                Return vTamY
            End If

        Loop

        Return vTamY

    End Function
    ''' <summary>
    ''' Draws each wrapped line at vPos and moves the caller's vPos, because it is ByRef. Option
    ''' Compare Text makes the "C" and "R" tests case-insensitive, and any other value prints
    ''' left-aligned. With vTruncate only the first line is printed.
    ''' </summary>
    Public Sub gfunPrintTexto(vTexto As String, ByRef vPos As PointF, vWidth As Integer, vFont As Font, vBrush As Brush, vAlign As String, e As System.Drawing.Printing.PrintPageEventArgs, Optional vTruncate As Boolean = False)
        'FUNCAO RESPONSAVEL POR CARREGAR CAIXAR DE TEXTOS, SUBQUEBRA O TEXTO EM PARTES PARA 1 DE CADA VEZ ANDAR NO EIXO DA POSICAO Y COLANDO QUEBRA DE LINHA
        'INPUT(S) DA FUNCAO
        'vTexto - TEXTO QUE SERA IMPRESSO
        'VPos   - VARIAVEL ( TIPO : POINT(X,Y) PADRAO DEFINICAO DE POSICAO EIXO X E Y NA FISICA DO PONTEIRO DE IMPRESSAO DA IMPRESSORA
        'vWidth - PARAMETRO DE DELIMITAR O QUANTIDADE DE CARACTERES POR LINHA
        'VFont  - PARAMETRO QUE RECEBE A FONTE UTILIZADA NA IMPRSSAO 
        'vBrush - PARAMETRO QUE RECEBE A COR DA FONTE UTILIZADA NA IMPRSSAO
        'VAlign - PARAMETRO RESPONSAVEL POR TRATAR A QUANILDADE DE LINHA DO TEXTO,
        'o padrao e zero, porem carregar um parametro 'TRUNCAR' caso seja 1 retorna o tamanho e imprime apenas uma linha

        Dim funxTexto As String
        funxTexto = vTexto

        Dim funxSubTexto As String
        Dim funSizeF As New SizeF

        funSizeF = New SizeF

        Dim funX As Single = vPos.X

        'VERIFICAR SE A QUEBRA E NECESSARIA
        If vWidth <> 0 Then
            funxTexto = mSubQuebraTexto(funxTexto, vWidth, vFont, e)
        End If

        Do While funxTexto <> ""

            If InStr(funxTexto, vbCr & vbLf) > 0 Then
                funxSubTexto = Mid(funxTexto, 1, InStr(funxTexto, vbCr & vbLf) - 1)
                funxTexto = Mid(funxTexto, InStr(funxTexto, vbCr & vbLf) + 2)
            Else
                funxSubTexto = funxTexto
                funxTexto = ""
            End If

            'CARREGA PARA DESCOBRIR O AS CONFIGURACOES DA LINHA QUE QUER RETORNAR
            funSizeF = e.Graphics.MeasureString(funxSubTexto, vFont)

            'SERA IMPRESSO NA DIREITO PASSADO E DEVIDO A PARAMETRIZACAO DO ALINHAMENTO DA STRING APLICADO A FONT DO TEXTO
            'APESAR DO ALINHAMENTO ESTA PARAMETRIZADA NA FONTE E NECESSARIO DEFINIR A POSICAO X E Y , O VALOR DE CADA PARAMETRO DIFERENTE INTERFERE NO ALINHAMENTO
            vPos.X = funX
            If vAlign = "C" Then
                vPos.X = vPos.X + (vWidth - funSizeF.Width) / 2
                e.Graphics.DrawString(funxSubTexto, vFont, vBrush, vPos)
            ElseIf vAlign = "R" Then
                vPos.X = vPos.X + (vWidth - funSizeF.Width)
                e.Graphics.DrawString(funxSubTexto, vFont, vBrush, vPos)
            Else
                e.Graphics.DrawString(funxSubTexto, vFont, vBrush, vPos)
            End If

            'INCREMENTA O VPOS.Y COM O LENGHT DA FONTE, ACERTA ESPAÇAMENTO ENTRE AS LINHAS
            If funxTexto <> "" And vTruncate = False Then
                ' Y advances only when another line follows, so on return vPos.Y is the top of the
                ' last printed line. The caller must add that line's height to move below it.
                vPos.Y = vPos.Y + funSizeF.Height
            End If

            If vTruncate = True Then
                Exit Do
            End If

        Loop
    End Sub
    ''' <summary>
    ''' Walks the text like gfunPrintTexto but draws nothing. It only moves vPos as printing would,
    ''' so a caller can find where the text would end.
    ''' </summary>
    Public Sub gfunPrintTextoDum(vTexto As String, ByRef vPos As PointF, vWidth As Integer, vFont As Font, vBrush As Brush, vAlign As String, e As System.Drawing.Printing.PrintPageEventArgs, Optional vTruncate As Boolean = False)
        'ESTA FUNCAO E BASEADA NA FUNCAO ANTERIOR PORÉM O VPOS.Y NAO E INCRIMENTADO E NEM CRIADA A QUEBRA entre as linhas
        'INPUT(S) DA FUNCAO
        'vTexto - TEXTO QUE SERA IMPRESSO
        'VPos   - VARIAVEL ( TIPO : POINT(X,Y) PADRAO DEFINICAO DE POSICAO EIXO X E Y NA FISICA DO PONTEIRO DE IMPRESSAO DA IMPRESSORA
        'vWidth - PARAMETRO DE DELIMITAR O QUANTIDADE DE CARACTERES POR LINHA
        'VFont  - PARAMETRO QUE RECEBE A FONTE UTILIZADA NA IMPRSSAO 
        'vBrush - PARAMETRO QUE RECEBE A COR DA FONTE UTILIZADA NA IMPRSSAO
        'VAlign - PARAMETRO RESPONSAVEL POR TRATAR A QUANILDADE DE LINHA DO TEXTO,
        'o padrao e zero, porem carregar um parametro 'TRUNCAR' caso seja 1 retorna o tamanho e imprime uma linha
        Dim funxTexto As String
        funxTexto = vTexto

        Dim funxSubTexto As String
        Dim funSizeF As New SizeF

        funSizeF = New SizeF

        Dim funX As Single = vPos.X

        'VERIFICAR SE SERA NECESSARIA A QUEBRA DE LINHA
        If vWidth <> 0 Then
            funxTexto = mSubQuebraTexto(funxTexto, vWidth, vFont, e)
        End If

        Do While funxTexto <> ""

            If InStr(funxTexto, vbCr & vbLf) > 0 Then
                funxSubTexto = Mid(funxTexto, 1, InStr(funxTexto, vbCr & vbLf) - 1)
                funxTexto = Mid(funxTexto, InStr(funxTexto, vbCr & vbLf) + 2)
            Else
                funxSubTexto = funxTexto
                funxTexto = ""
            End If
            'CARREGA PARA DESCOBRIR O AS CONFIGURACOES DA LINHA QUE QUER RETORNAR
            funSizeF = e.Graphics.MeasureString(funxSubTexto, vFont)

            'SETA O TEXTO A SER IMPRESSO NA POSICAO ESPECIFICADA
            vPos.X = funX
            If vAlign = "C" Then
                vPos.X = vPos.X + (vWidth - funSizeF.Width) / 2
            ElseIf vAlign = "R" Then
                vPos.X = vPos.X + (vWidth - funSizeF.Width)
            End If

            'INCREMENTA O VPOS.Y COM O LENGHT DA FONTE, ACERTA ESPAÇAMENTO ENTRE AS LINHAS
            If funxTexto <> "" And vTruncate = False Then
                vPos.Y = vPos.Y + funSizeF.Height
            End If

            If vTruncate = True Then
                Exit Do
            End If

        Loop
    End Sub
    ''' <summary>
    ''' Returns how many leading characters of vFrase fit in vWidth. When the fitting prefix holds a
    ''' space, the count ends at the last space in it, so words are not cut and the space stays at
    ''' the end of the line.
    ''' </summary>
    Public Function gFunPegaComp(vFrase As String, vWidth As Integer, vFont As Font, e As System.Drawing.Printing.PrintPageEventArgs) As Integer
        'FUNCAO RESPONSAVEL POR COMPARAR E TORNAR UTILIZANDO ESPAÇO PARA A QUEBRA DE TEXTO POR CARACTER ESPECIFICO
        'INPUT(S) TIPO STRING QUE SERA COMPARADO OS ESPAÇOS PARA NAO DESFIGURAR AS LINHAS QUEBRADAS
        Dim funsizeF As New SizeF
        Dim funSingle As Long
        Dim funlop, funEspaco, vVezesPorFrase As Integer

        funsizeF = New SizeF


        funsizeF = e.Graphics.MeasureString(vFrase, vFont)
        If funsizeF.Width <= vWidth Then
            Return Len(vFrase)
        End If

        ' The starting count is vWidth divided by the width of a space, capped at the phrase
        ' length. With width 300 and a space 10 wide it starts at 30 characters. The loop then
        ' drops one character at a time until the measured prefix fits.
        funsizeF = e.Graphics.MeasureString(" ", vFont)
        funSingle = Int(vWidth / funsizeF.Width)
        If funSingle > Len(vFrase) Then funSingle = Len(vFrase)

        For funlop = funSingle To 1 Step -1
            funsizeF = e.Graphics.MeasureString(Mid(vFrase, 1, funlop), vFont)

            If funsizeF.Width <= vWidth Then
                If InStr(Mid(vFrase, 1, funlop), " ") > 0 Then
                    '-- Controla a qtd de Espaços
                    funEspaco = funlop
                    For vVezesPorFrase = funEspaco To 1 Step -1
                        If Mid(vFrase, vVezesPorFrase, 1) = " " Then 'Esta acertando o comp. pelo primeiro espaço encontrado de trás para frente.
                            '--Ira retorar a posição de vezes por frase e podera quebrar esta linha
                            Return vVezesPorFrase
                        End If
                    Next
                Else
                    ' A prefix with no space is cut mid-word at the widest fit.
                    Return funlop
                End If
            End If
        Next

        ' Reached when not even one character fits, or when funSingle is 0 and the loop does not
        ' run, so 0 can be returned.
        Return funSingle

    End Function

    ''' <summary>
    ''' Rebuilds vTexto with CRLF breaks so that no line is wider than vCompr, keeping the CRLF
    ''' breaks already present.
    ''' </summary>
    Public Function mSubQuebraTexto(vTexto As String, _
        vCompr As Integer, _
        vFont As Font, e As System.Drawing.Printing.PrintPageEventArgs) As String
        'FUNCAO RESPONSAVEL PELA QUEBRA DE TEXTO UTILIZANDO COMO PARAMETRO A PRINTPAGEEVENTARGS PARA PEGAR AS CONFIGURACOES DOS RASTROS
        'DA PRINTER PREVIEW
        'INPUT(S) DA FUNCAO
        'vTexto - TEXTO QUE SERA IMPRESSO
        'vWidth - PARAMETRO DE DELIMITAR O QUANTIDADE DE CARACTERES POR LINHA
        'VFont  - PARAMETRO QUE RECEBE A FONTE UTILIZADA NA IMPRSSAO 
        'vBrush - PARAMETRO QUE RECEBE A COR DA FONTE UTILIZADA NA IMPRSSAO
        'VAlign - PARAMETRO RESPONSAVEL POR TRATAR A QUANILDADE DE LINHA DO TEXTO,
        'o padrao e zero, porem carregar um parametro 'TRUNCAR' caso seja 1 retorna o tamanho

        Dim funsize As SizeF
        funsize = New SizeF


        Dim result, SubTexto, xTexto As String
        Dim vTamanho As Long


        result = ""
        xTexto = vTexto

        Do While xTexto <> ""

            If InStr(xTexto, vbCr & vbLf) > 0 Then
                SubTexto = Mid(xTexto, 1, InStr(xTexto, vbCr & vbLf) - 1)
                xTexto = Mid(xTexto, InStr(xTexto, vbCr & vbLf) + 2)

                vTamanho = gFunPegaComp(SubTexto, vCompr, vFont, e)
                ' The overflow is pushed back to the front of xTexto, so the next pass wraps it
                ' again and one long line may split many times. The vTamanho > 0 test keeps a line
                ' whole when gFunPegaComp returns 0; without it the same text would be put back
                ' unchanged and the loop would never end.
                If vTamanho <> Len(SubTexto) And vTamanho > 0 Then
                    xTexto = Mid(SubTexto, vTamanho + 1) & vbCr & vbLf & xTexto
                    SubTexto = Mid(SubTexto, 1, vTamanho)
                End If
            Else
                SubTexto = xTexto
                xTexto = ""
                vTamanho = gFunPegaComp(SubTexto, vCompr, vFont, e)
                If vTamanho <> Len(SubTexto) And vTamanho > 0 Then
                    xTexto = Mid(SubTexto, vTamanho + 1)
                    SubTexto = Mid(SubTexto, 1, vTamanho)
                End If
            End If

            ' While result is still blank, the next line replaces it instead of being appended.
            ' Blank or space-only lines at the start are therefore dropped.
            If Trim(result) = "" Then
                result = SubTexto
            Else
                result = result & vbCr & vbLf & SubTexto
            End If
        Loop

        Return result

    End Function
    Public Function gFunTwips2Pixel() As Integer
        Return 14
    End Function
    Public Function gCen2Pix() As Integer
        Return 39
    End Function
    Public Sub mSubPrintLogo(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal vTop As Integer, ByVal vLeft As Integer, _
       Optional ByVal vMaxHeight As Integer = 0, Optional ByVal vMaxWidth As Integer = 0, Optional ByVal vSeqEmp As Integer = 1)
        Dim printRect As Rectangle
        Dim LocalPictureBox As New System.Windows.Forms.PictureBox
        Dim vHeight, vWidth As Integer

        'BUSCANDO A LOGO NO LOCAL DA APLICACAO
        Dim strImg As String = My.Application.Info.DirectoryPath
        'VERIFICAR SE O PROGRAMA ESTA PARAMETRIZADO PARA IMPRIMIR LOGOMARCA
        Dim strLogImp As String = "LogoImp"

        'VERIFICAR SE OS PARAMETROS FOREM DIFERENTES DE 1 QUE ERA O NORMAL GEREAR AS DIFERENTES LOGOMARCAS
        If vSeqEmp > 1 Then
            ' With vSeqEmp 2 the file is LogoImp002.JPG; 1 or less uses LogoImp.JPG.
            strLogImp = strLogImp & Format(vSeqEmp, "000")
        End If

        strLogImp = strLogImp & ".JPG"

        If Dir(strImg & "\" & strLogImp, FileAttribute.Normal).ToString = "" Then
            ' The logo is optional: when the file is not in the application folder nothing is
            ' printed.
            LocalPictureBox.Dispose()
            Exit Sub
        End If

        LocalPictureBox.Load(strImg & "\" & strLogImp)
        Dim LoadedImage As Image = LocalPictureBox.Image


        'CONVERTENDO LA PARA BITMAP
        mSubConvBitmap(LocalPictureBox)
        LoadedImage.Dispose()

        LocalPictureBox.SizeMode = PictureBoxSizeMode.AutoSize

        vHeight = LocalPictureBox.Height
        vWidth = LocalPictureBox.Width

        printRect.Height = vHeight
        printRect.Width = vWidth

        'PRESERVAR PROPORCAO DA IMAGEM DO PICTURE
        If vMaxHeight <> 0 Then
            If vHeight > vMaxHeight Then
                'PRESERVAR PROPORCAO DA IMAGEM DO PICTURE
                printRect.Height = vMaxHeight
                ' The height cap keeps proportions: a 400x200 image with vMaxHeight 100 prints
                ' 200x100.
                printRect.Width = (vWidth * vMaxHeight) / vHeight
            Else
                'PRESERVAR PROPORCAO DA IMAGEM DO PICTURE
                printRect.Height = LocalPictureBox.Height
                printRect.Width = LocalPictureBox.Width
            End If
        End If

        If vMaxWidth <> 0 Then
            ' The width rule runs after the height rule and shrinks its result further when it is
            ' still wider than vMaxWidth, so both limits are kept. For example, 300x150 with
            ' vMaxWidth 150 prints 150x75.
            If printRect.Width > vMaxWidth Then
                'PRESERVAR PROPORCAO DA IMAGEM DO PICTURE
                printRect.Height = (printRect.Height * vMaxWidth) / printRect.Width
                printRect.Width = vMaxWidth
            End If
        End If

        printRect.X = vLeft
        printRect.Y = vTop

        e.Graphics.DrawImage(LocalPictureBox.Image, printRect)

        LocalPictureBox.Image.Dispose()
        LocalPictureBox.Dispose()

    End Sub
    ''' <summary>
    ''' Copies the loaded image into a new Bitmap of the same pixel size and puts the copy in the
    ''' PictureBox in place of the loaded image.
    ''' </summary>
    Public Sub mSubConvBitmap(vPicture As PictureBox)
        Dim pic_image As Image
        Dim pic_bitmap As Bitmap
        Dim pic_graphic As Graphics

        pic_image = vPicture.Image
        pic_bitmap = New Bitmap(pic_image.Width, pic_image.Height)
        pic_graphic = Graphics.FromImage(pic_bitmap)
        pic_graphic.DrawImage(pic_image, _
            New Rectangle(0, 0, pic_image.Width, pic_image.Height), _
            0, 0, pic_image.Width, pic_image.Height, _
            GraphicsUnit.Pixel)
        pic_graphic.Dispose()

        vPicture.Image = pic_bitmap

    End Sub
    ''' <summary>
    ''' Builds the width string for a Code 128C symbol. Each entry lists bar and space widths in
    ''' modules, alternating and starting with a bar. vCodigo is read as digit pairs, and each pair
    ''' from 00 to 99 picks one entry.
    ''' </summary>
    Public Function mSubFormaCodBarra(vCodigo As String) As String
        Dim Lista_c(110) As String
        Dim codigo As String = ""

        ' Monta o vetor de caracteres "ASCII" para montagem do codigo de barra
        Lista_c(0) = "212222"
        Lista_c(1) = "222122"
        Lista_c(2) = "222221"
        Lista_c(3) = "121223"
        Lista_c(4) = "121322"
        Lista_c(5) = "131222"
        Lista_c(6) = "122213"
        Lista_c(7) = "122312"
        Lista_c(8) = "132212"
        Lista_c(9) = "221213"
        Lista_c(10) = "221312"
        Lista_c(11) = "231212"
        Lista_c(12) = "112232"
        Lista_c(13) = "122132"
        Lista_c(14) = "122231"
        Lista_c(15) = "113222"
        Lista_c(16) = "123122"
        Lista_c(17) = "123221"
        Lista_c(18) = "223211"
        Lista_c(19) = "221132"
        Lista_c(20) = "221231"
        Lista_c(21) = "213212"
        Lista_c(22) = "223112"
        Lista_c(23) = "312131"
        Lista_c(24) = "311222"
        Lista_c(25) = "321122"
        Lista_c(26) = "321221"
        Lista_c(27) = "312212"
        Lista_c(28) = "322112"
        Lista_c(29) = "322211"
        Lista_c(30) = "212123"
        Lista_c(31) = "212321"
        Lista_c(32) = "232121"
        Lista_c(33) = "111323"
        Lista_c(34) = "131123"
        Lista_c(35) = "131321"
        Lista_c(36) = "112313"
        Lista_c(37) = "132113"
        Lista_c(38) = "132311"
        Lista_c(39) = "211313"
        Lista_c(40) = "231113"
        Lista_c(41) = "231311"
        Lista_c(42) = "112133"
        Lista_c(43) = "112331"
        Lista_c(44) = "132131"
        Lista_c(45) = "113123"
        Lista_c(46) = "113321"
        Lista_c(47) = "133121"
        Lista_c(48) = "313121"
        Lista_c(49) = "211331"
        Lista_c(50) = "231131"
        Lista_c(51) = "213113"
        Lista_c(52) = "213311"
        Lista_c(53) = "213131"
        Lista_c(54) = "311123"
        Lista_c(55) = "311321"
        Lista_c(56) = "331121"
        Lista_c(57) = "312113"
        Lista_c(58) = "312311"
        Lista_c(59) = "332111"
        Lista_c(60) = "314111"
        Lista_c(61) = "221411"
        Lista_c(62) = "431111"
        Lista_c(63) = "111224"
        Lista_c(64) = "111422"
        Lista_c(65) = "121124"
        Lista_c(66) = "121421"
        Lista_c(67) = "141122"
        Lista_c(68) = "141221"
        Lista_c(69) = "112214"
        Lista_c(70) = "112412"
        Lista_c(71) = "122114"
        Lista_c(72) = "122411"
        Lista_c(73) = "142112"
        Lista_c(74) = "142211"
        Lista_c(75) = "241211"
        Lista_c(76) = "221114"
        Lista_c(77) = "413111"
        Lista_c(78) = "241112"
        Lista_c(79) = "134111"
        Lista_c(80) = "111242"
        Lista_c(81) = "121142"
        Lista_c(82) = "121241"
        Lista_c(83) = "114212"
        Lista_c(84) = "124112"
        Lista_c(85) = "124211"
        Lista_c(86) = "411212"
        Lista_c(87) = "421112"
        Lista_c(88) = "421211"
        Lista_c(89) = "212141"
        Lista_c(90) = "214121"
        Lista_c(91) = "412121"
        Lista_c(92) = "111143"
        Lista_c(93) = "111341"
        Lista_c(94) = "131141"
        Lista_c(95) = "114113"
        Lista_c(96) = "114311"
        Lista_c(97) = "411113"
        Lista_c(98) = "411311"
        Lista_c(99) = "113141"
        Lista_c(100) = "114131"
        Lista_c(101) = "311141"
        Lista_c(102) = "411131"
        Lista_c(103) = "211412"
        Lista_c(104) = "211214"
        Lista_c(105) = "211232"
        Lista_c(110) = "2331112"

        Dim peso As Integer = 1
        ' The checksum starts from 105, the Start C value, and the first pair has weight 1. For
        ' "1234": 105 + 12*1 + 34*2 = 185, and 185 Mod 103 = 82.
        Dim soma As Integer = 105
        Dim checkSum As Integer
        Dim c As Integer

        ' Pega os digitos do codigo de barra e calcula o checksum.
        For c = 1 To Len(vCodigo) Step 2
            soma = soma + Val(Mid$(vCodigo, c, 2)) * peso
            peso = peso + 1
        Next
        checkSum = soma Mod 103

        ' Calcula o valor tabelado correspondente ao par de digitos
        ' registrados no objeto lblEA. Cada digito deve ser representado na forma de codigo de barra.
        ' Monta o codigo de barra.
        For c = 1 To Len(vCodigo) Step 2
            codigo = codigo & Lista_c(Val(Mid$(vCodigo, c, 2)))
        Next

        ' Start C pattern, then the data, then the check pattern, then the seven-width stop
        ' pattern, which ends on a bar.
        codigo = Lista_c(105) & codigo & Lista_c(checkSum) & Lista_c(110)

        Return codigo

    End Function
    ''' <summary>
    ''' Draws the pattern from mSubFormaCodBarra as vertical lines running from vY down 1.2 *
    ''' gCen2Pix (46.8).
    ''' </summary>
    Public Sub mSubPrintCodBar128C(vCodBarra As String, _
        e As System.Drawing.Printing.PrintPageEventArgs, _
        vX As Single, vY As Single)

        Dim vCodBar128C As String = mSubFormaCodBarra(vCodBarra)
        Dim vAux As Integer

        Dim pen1 As New Pen(Color.FromArgb(255, 0, 0, 0), 1.0F)

        Dim vX1, vY1, vY2 As Single
        vX1 = vX

        ' Cria um objeto Pen  
        ' Passando uma cor e uma largura
        vY2 = vY + (1.2 * gCen2Pix)

        For vAux = 1 To Len(vCodBar128C)
            ' Odd positions are bars and even positions are spaces, because every pattern starts
            ' with a bar.
            If vAux Mod 2 = 1 Then 'Impar
                Dim X As Integer
                If Val(Mid(vCodBar128C, vAux, 1)) = 1 Then
                    pen1.Width = 1.0F
                    e.Graphics.DrawLine(pen1, vX1, vY, vX1, vY2)
                ElseIf Val(Mid(vCodBar128C, vAux, 1)) = 2 Then
                    pen1.Width = 1.8F
                    ' Pen width grows 0.8 per extra module and the line moves right by half that
                    ' growth, 0.4 per module. So the left edge of the bar stays at vX1 - 0.5
                    ' whatever its width.
                    e.Graphics.DrawLine(pen1, vX1 + 0.4F, vY, vX1 + 0.4F, vY2)
                ElseIf Val(Mid(vCodBar128C, vAux, 1)) = 3 Then
                    pen1.Width = 2.6F
                    e.Graphics.DrawLine(pen1, vX1 + 0.8F, vY, vX1 + 0.8F, vY2)
                ElseIf Val(Mid(vCodBar128C, vAux, 1)) = 4 Then
                    pen1.Width = 3.4F
                    e.Graphics.DrawLine(pen1, vX1 + 1.2F, vY, vX1 + 1.2F, vY2)
                End If

                For X = 1 To Val(Mid(vCodBar128C, vAux, 1))
                    ' A bar moves X by 0.02 * gCen2Pix (0.78) per module, while a space moves it
                    ' by its digit value directly.
                    vX1 = vX1 + (0.02 * gCen2Pix)
                Next X
            Else
                vX1 = vX1 + Val(Mid(vCodBar128C, vAux, 1))

            End If
        Next

        pen1.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the same barcode through BarcodeLib, encoded as an image vLarg wide and 1.2 * gCen2Pix
    ''' high. The image is drawn at its own pixel size at vX, vY.
    ''' </summary>
    Public Sub mSubPrintCodBar128C_new(vCodBarra As String, _
        e As System.Drawing.Printing.PrintPageEventArgs, _
        vX As Single, vY As Single, vLarg As Single)

        Dim PrintRect As Rectangle
        Dim LocalPictureBox As New System.Windows.Forms.PictureBox

        ' A 1x1 white bitmap gives the PictureBox an image before encoding.
        Dim BmpBranco As New Bitmap(1, 1)
        BmpBranco.SetPixel(0, 0, System.Drawing.Color.White)
        LocalPictureBox.Image = BmpBranco

        Dim MyBarcode As New BarcodeLib.Barcode
        Dim Type As BarcodeLib.TYPE

        Dim vHeight As Single


        Type = BarcodeLib.TYPE.UNSPECIFIED
        Type = BarcodeLib.TYPE.CODE128C

        vHeight = 1.2 * gCen2Pix

        Try
            If Type <> BarcodeLib.TYPE.UNSPECIFIED Then
                LocalPictureBox.Image = MyBarcode.Encode(Type, vCodBarra.Trim, Color.Black, Color.White, vLarg, vHeight)
                LocalPictureBox.Width = LocalPictureBox.Image.Width
                LocalPictureBox.Height = LocalPictureBox.Image.Height

                'PRESERVAR PROPORCAO DA IMAGEM DO PICTURE
                PrintRect.Height = LocalPictureBox.Image.Height
                PrintRect.Width = LocalPictureBox.Image.Width

                ' Rectangle coordinates are Integer, so vX and vY are rounded.
                PrintRect.X = vX
                PrintRect.Y = vY
                e.Graphics.DrawImage(LocalPictureBox.Image, PrintRect)
            End If
        Catch ex As Exception
            ' Encoding errors are shown in a message box and not rethrown, so the page goes on
            ' printing without the barcode.
            MessageBox.Show(ex.Message)
        End Try

        If LocalPictureBox.Image IsNot Nothing AndAlso LocalPictureBox.Image IsNot BmpBranco Then LocalPictureBox.Image.Dispose()
        BmpBranco.Dispose()
        LocalPictureBox.Dispose()

    End Sub
End Module
