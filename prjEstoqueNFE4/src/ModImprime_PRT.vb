Imports System.Drawing.Printing


''' <summary>
''' Printer twin of ModImprime_PDF: interprets the same layout script (a .PRT file, or the
''' SyslistConf rows of a report) and draws it on printer pages through System.Drawing.Printing.
''' The script reading, the parameters, the declares, the filter dialog and the record sets are
''' the shared routines of modImprime (gNumFil = 0 means the script is in mQueryCmd, otherwise it
''' is the open file gNumFil). Each PrintPage draws one page: the page graphics are kept in gGraf
''' with the point as world unit, so the script's centimetres convert with the same factor the PDF uses
''' (72 / 2.54 points per centimetre) and every position matches the PDF output.
''' </summary>
Module ModImprime_PRT

   Private Const gCen2Pix As Single = 72 / 2.54

   ''' <summary>
   ''' Graphics of the page being printed; Nothing outside a print job.
   ''' </summary>
   Private gGraf As Graphics
   ''' <summary>
   ''' Height of the page being printed, in points.
   ''' </summary>
   Private gPageHeight As Single
   ''' <summary>
   ''' Page-break flag, as in ModImprime_PDF: set by NEWPAGE or by a grid cell that no longer
   ''' fits; every block runner returns at once when it is set, and PrintPage asks for one more
   ''' page.
   ''' </summary>
   Private gHasMorePages As Boolean
   ''' <summary>
   ''' Last drawing position in points (X, Y of the text base line), margins included.
   ''' </summary>
   Private gsPos As PointF
   Private gsBrush As Brush = Brushes.Black
   Private gsLinePen As New Pen(Color.Black, 1)
   Private gsFontStyle As FontStyle = FontStyle.Regular

   Private gScaleMode As Integer = 3
   Private gsFont_name As String = "Arial"
   Private gsFont_size As Single = 8
   Private gsFont_bold As Boolean = False
   Private gsFont_italic As Boolean = False
   Private gsFont_underline As Boolean = False
   ''' <summary>
   ''' 1 portrait, 2 landscape, anything else leaves the printer's default.
   ''' </summary>
   Private gOrient As Integer
   ''' <summary>
   ''' Margins in points (set by DEFINEMARGEM in centimetres), added to every later coordinate.
   ''' </summary>
   Private gMargSup As Single
   Private gMargInf As Single
   Private gMargEsq As Single
   Private gMargDir As Single
   Private gPag As Integer

   'Header e Footer (arrays with the spare last slot, as in ModImprime_PDF)
   Private mmPrintHeader() As String
   Private mmPrintFooter() As String
   ''' <summary>
   ''' Header height in centimetres; footer height in points (converted when parsed).
   ''' </summary>
   Private gnTamHeader As Single
   Private gnTamFooter As Single

   'Print
   Private mmPrintLinha() As String
   Private mmPrintLinha_Acao As String = ""
   Private msLinComando_Acao As String = ""

   'PrintGrid
   Private gGridColIni As Single
   Private gGridColTam As Single
   Private gGridQtdCol As Integer
   Private gGridLinIni As Single
   Private gGridLinTam As Single
   Private gGridQtdLin As Integer
   Private gGridOutline As Integer
   Private gGridPosCol() As Single
   Private gGridCol As Integer
   Private gGridRow As Integer
   Private gLinOld As Single
   ''' <summary>
   ''' Block line where a grid record (mnGridLin) or a while record (mnWhileLin) resumes after a
   ''' page break in its middle.
   ''' </summary>
   Private mnGridLin As Integer
   Private mnWhileLin As Integer

   Private gsArqConf As String

   Private gsPicture As Image
   Private gFlaLoadPic As Boolean = False

   ''' <summary>
   ''' Printer of the running job; #PRINTLABEL prints its labels on it.
   ''' </summary>
   Private gPrinter As PrinterSettings

   'PrintLabel: label layout and commands
   Private mmPrintLabel() As String
   Private gLabColIni As Single
   Private gLabColTam As Single
   Private gLabQtdCol As Integer
   Private gLabLinIni As Single
   Private gLabLinTam As Single
   Private gLabQtdLin As Integer
   Private gLabMargSup As Single
   Private gLabMargEsq As Single


   ''' <summary>
   ''' Prints the layout script file vArqConf. vParametro feeds #PARAMETRO (";"-separated values);
   ''' vNomObj names the printer: "Printer" (or empty) is the default printer.
   ''' </summary>
   Public Sub gSubImprimeConf(ByVal vDbSys As SqlClient.SqlConnection, _
                              ByVal vArqConf As String, _
                              ByVal vParametro As String, _
                              ByVal vNomObj As String)
      Dim mComando As String
      Dim flaOrienta_inicial As Boolean = False
      Dim flaResolu_inicial As Boolean = False
      Dim flaFiltro As Boolean = False

      'Verifica se o arquivo de configuração de impressão é valido
      If Dir(vArqConf) = "" Then
         MsgBox("Arquivo de configuracao de impressão invalido [" & vArqConf & "]")
         Exit Sub
      End If

      mSubIniciaVariaveis()
      gsArqConf = vArqConf

      'Mostra o Formulario de Status
      frmGENStatus.mnCancel = False
      frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
      frmGENStatus.Show()
      frmGENStatus.Refresh()
      Application.DoEvents()

      'Verifica se existe o comando Filtro
      gNumFil = FreeFile()
      FileOpen(gNumFil, gsArqConf, OpenMode.Input)
      Do While Not EOF(gNumFil)
         If Trim(UCase(LineInput(gNumFil))) = "#FILTRO" Then flaFiltro = True
      Loop
      FileClose(gNumFil)

      ' Setup pass: the first SCALEMODE and ORIENTATION lines and the #PARAMETRO, #DECLARE and
      ' #RECORDSET directives, up to #FILTRO. The page pass reopens the file from its first line.
      gNumFil = FreeFile()
      FileOpen(gNumFil, gsArqConf, OpenMode.Input)
      Do While Not EOF(gNumFil)
         mComando = UCase(LineInput(gNumFil))
         If InStr(mComando, "SCALEMODE") > 0 And Not flaResolu_inicial Then
            mFunTrataFuncao_INI(mComando)
            flaResolu_inicial = True
         ElseIf InStr(mComando, "ORIENTATION") > 0 And Not flaOrienta_inicial Then
            mFunTrataFuncao_INI(mComando)
            flaOrienta_inicial = True
         ElseIf Trim(mComando) = "#PARAMETRO" Then
            mSubInterpParametro(vParametro)
         ElseIf Trim(mComando) = "#DECLARE" Then
            mSubInterpDeclare()
         ElseIf Trim(mComando) = "#RECORDSET" And flaFiltro Then
            mSubInterpRecordSet()
         ElseIf Trim(mComando) = "#FILTRO" Then
            If Not mSubInterpFiltro() Then
               FileClose(gNumFil)
               frmGENStatus.Hide()
               Cursor.Current = Cursors.Default
               Exit Sub
            End If
            Exit Do
         End If
      Loop
      FileClose(gNumFil)

      Dim vPrint As New PrintDocument
      If Trim(vNomObj) <> "" And UCase(Trim(vNomObj)) <> "PRINTER" Then
         vPrint.PrinterSettings.PrinterName = vNomObj
      End If
      vPrint.DocumentName = Dir(vArqConf)

      mSubImprime(vPrint)
   End Sub


   ''' <summary>
   ''' Prints the layout script stored in SyslistConf under report number vCodRel on the printer
   ''' the user picks. vParametro feeds #PARAMETRO.
   ''' </summary>
   Public Sub gSubImprimeConfDB(ByVal vDbSys As SqlClient.SqlConnection, ByVal vCodRel As Integer, _
                                ByVal vParametro As String)
      Dim i As Integer
      Dim mComando As String
      Dim flaOrienta As Boolean = False
      Dim flaResolu As Boolean = False
      Dim flaFiltro As Boolean = False

      mSubIniciaVariaveis()
      gNumFil = 0

      'Define a Query de configuração de impressão
      Dim vCmd As New SqlClient.SqlCommand("SELECT Texto FROM SyslistConf WHERE SeqLis = @SeqLis ORDER BY SeqReg ", vDbSys)
      vCmd.Parameters.AddWithValue("@SeqLis", vCodRel)
      Try
         Dim RecConf As SqlClient.SqlDataReader = vCmd.ExecuteReader()
         mQueryCmd = New DataTable
         mQueryCmd.Load(RecConf)
         mQueryCmd_cur = 0
         RecConf.Close()
      Catch ex As Exception
         MsgBox("Erro" & ex.Message)
         Exit Sub
      End Try

      For i = 0 To mQueryCmd.Rows.Count - 1
         If Trim(UCase(mQueryCmd.Rows(i).Item("Texto").ToString)) = "#FILTRO" Then flaFiltro = True
      Next i

      ' Setup directives; each reads its lines from the row after the directive. The page loop
      ' goes on from the row where the last of them stopped.
      For i = 0 To mQueryCmd.Rows.Count - 1
         mComando = Trim(UCase(mQueryCmd.Rows(i).Item("Texto").ToString))
         If mComando = "#PARAMETRO" Then
            mQueryCmd_cur = i + 1
            mSubInterpParametro(vParametro)
         ElseIf mComando = "#DECLARE" Then
            mQueryCmd_cur = i + 1
            mSubInterpDeclare()
         ElseIf mComando = "#RECORDSET" And flaFiltro Then
            mQueryCmd_cur = i + 1
            mSubInterpRecordSet()
         ElseIf mComando = "#FILTRO" Then
            mQueryCmd_cur = i + 1
            If Not mSubInterpFiltro() Then
               Cursor.Current = Cursors.Default
               Exit Sub
            End If
            Exit For
         End If
      Next i

      'Escolhe a impressora
      Dim vPrint As New PrintDocument
      Dim vPrinter As New PrintDialog
      vPrinter.Document = vPrint
      vPrinter.UseEXDialog = True
      If Not (vPrinter.ShowDialog() = DialogResult.OK) Then
         Exit Sub
      End If

      'Mostra o Formulario de Status
      frmGENStatus.mnCancel = False
      frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
      frmGENStatus.Show()
      frmGENStatus.Focus()
      Application.DoEvents()

      ' Orientation and scale come from the first matching rows anywhere in the script.
      For i = 0 To mQueryCmd.Rows.Count - 1
         mComando = UCase(mQueryCmd.Rows(i).Item("Texto").ToString)
         If InStr(mComando, "SCALEMODE") > 0 And Not flaResolu Then
            mFunTrataFuncao_INI(mComando)
            flaResolu = True
         ElseIf InStr(mComando, "ORIENTATION") > 0 And Not flaOrienta Then
            mFunTrataFuncao_INI(mComando)
            flaOrienta = True
         End If
      Next i

      vPrint.DocumentName = "Listagem " & Trim(vCodRel)
      mSubImprime(vPrint)
   End Sub

   ''' <summary>
   ''' Resets the print state shared by both entry points.
   ''' </summary>
   Private Sub mSubIniciaVariaveis()
      gFlaLoadPic = False
      gUltPar = 0
      ReDim gVariavel(0)
      ReDim mmPrintFooter(0)
      ReDim mmPrintHeader(0)
      ReDim mmPrintLinha(0)
      gMargSup = 0
      gMargEsq = 0
      gMargInf = 0
      gMargDir = 0
      gnTamHeader = 0
      gnTamFooter = 0
      gOrient = 0
      gPag = 1
   End Sub

   ''' <summary>
   ''' Keeps the declared variables, then runs the print job: one PrintPage per page until the
   ''' script ends, is cancelled or fails.
   ''' </summary>
   Private Sub mSubImprime(ByVal vPrint As PrintDocument)
      Dim i As Integer

      ReDim gVariavelIni(0)
      For i = 0 To UBound(gVariavel) - 1
         ReDim Preserve gVariavelIni(i + 1)
         gVariavelIni(i) = gVariavel(i)
      Next i

      If gOrient = 1 Then
         vPrint.DefaultPageSettings.Landscape = False
      ElseIf gOrient = 2 Then
         vPrint.DefaultPageSettings.Landscape = True
      End If

      ' frmGENStatus shows the progress, so no printing dialog of its own.
      vPrint.PrintController = New StandardPrintController
      AddHandler vPrint.BeginPrint, AddressOf mSubPrint_ini
      AddHandler vPrint.PrintPage, AddressOf mSubPrintPage
      AddHandler vPrint.EndPrint, AddressOf mSubPrint_end

      Cursor.Current = Cursors.WaitCursor
      gPrinter = vPrint.PrinterSettings
      Try
         vPrint.Print()
      Catch ex As Exception
         MsgBox(ex.Message)
      End Try
      gPrinter = Nothing
      gGraf = Nothing

      frmGENStatus.Hide()
      Cursor.Current = Cursors.Default
   End Sub

   ''' <summary>
   ''' Restores the declared variables and, for a script file, reopens it at its first line.
   ''' </summary>
   Private Sub mSubPrint_ini(ByVal sender As Object, ByVal e As PrintEventArgs)
      Dim i As Integer

      ReDim gVariavel(0)
      For i = 0 To UBound(gVariavelIni) - 1
         ReDim Preserve gVariavel(i + 1)
         gVariavel(i) = gVariavelIni(i)
      Next i

      If gNumFil <> 0 Then
         gNumFil = FreeFile()
         FileOpen(gNumFil, gsArqConf, OpenMode.Input)
      End If

      ReDim mmPrintLinha(0)
      mmPrintLinha_Acao = ""
      msLinComando_Acao = ""
   End Sub

   Private Sub mSubPrint_end(ByVal sender As Object, ByVal e As PrintEventArgs)
      If gNumFil = 0 Then
         mQueryCmd.Dispose()
         mQueryCmd_cur = 0
      Else
         FileClose(gNumFil)
      End If
   End Sub

   ''' <summary>
   ''' Draws one page: a block that the previous page interrupted is resumed first, below the
   ''' header, then the script goes on from its current line. Another page follows only when a
   ''' page break was requested.
   ''' </summary>
   Private Sub mSubPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
      Dim upd_Conf As String = ""

      e.HasMorePages = False
      gHasMorePages = False
      mSubPreparaPagina(e)

      If UBound(mmPrintLinha) > 0 And mmPrintLinha_Acao = "mSubInterpImpressaoGrid" Then
         mSubPrintHeader()
         gGridLinIni = gnTamHeader * gCen2Pix
         gGridRow = 1
         If Not mSubInterpImpressaoGrid(True) Then
            e.HasMorePages = gHasMorePages
            Exit Sub
         End If
      ElseIf UBound(mmPrintLinha) > 0 And mmPrintLinha_Acao = "mSubInterpImpressaoWhile" Then
         mSubPrintHeader()
         gGridLinIni = gnTamHeader * gCen2Pix
         gGridRow = 1
         If Not mSubInterpImpressaoWhile(True) Then
            e.HasMorePages = gHasMorePages
            Exit Sub
         End If
      ElseIf mmPrintLinha_Acao = "mSubInterpImpressao" Then
         mSubPrintHeader()
         gGridLinIni = gnTamHeader * gCen2Pix
         If Not mSubInterpImpressao() Then
            e.HasMorePages = gHasMorePages
            Exit Sub
         End If
      End If

      ReDim mmPrintLinha(0)
      mmPrintLinha_Acao = ""

      Do While mFunLeLinha(upd_Conf)
         'Verifica cancelamento
         If frmGENStatus.mnCancel Then Exit Sub

         Select Case Trim(UCase(upd_Conf))
            Case "#EXECUTESQL"
               ' As in ModImprime_PDF, only a script kept in the database executes SQL.
               If gNumFil = 0 Then
                  If Not mSubInterpExecuteSQL() Then Exit Sub
               End If
            Case "#RECORDSET"
               If Not mSubInterpRecordSet() Then Exit Sub
            Case "#PRINT"
               If Not mSubInterpImpressao() Then
                  e.HasMorePages = gHasMorePages
                  Exit Sub
               End If
            Case "#PRINTGRID"
               If Not mSubInterpImpressaoGrid(False) Then
                  e.HasMorePages = gHasMorePages
                  Exit Sub
               End If
            Case "#PRINTLABEL"
               If gNumFil = 0 Then mSubInterpImpressaoLabel()
            Case "#PRINTWHILE"
               If Not mSubInterpImpressaoWhile(False) Then
                  e.HasMorePages = gHasMorePages
                  Exit Sub
               End If
            Case "#PRINTHEADER"
               mSubInterpImpressaoHeader()
            Case "#PRINTFOOTER"
               mSubInterpImpressaoFooter()
         End Select
      Loop
   End Sub

   ''' <summary>
   ''' Reads the next script line (the next SyslistConf row when gNumFil = 0, else the next line
   ''' of the open file) and moves past it. False at the end of the script.
   ''' </summary>
   Private Function mFunLeLinha(ByRef vLinha As String) As Boolean
      If gNumFil = 0 Then
         If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then Return False
         vLinha = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
         mQueryCmd_cur = mQueryCmd_cur + 1
      Else
         If EOF(gNumFil) Then Return False
         vLinha = LineInput(gNumFil)
      End If
      Return True
   End Function

   ''' <summary>
   ''' Reads a { } block into an array with the spare last slot; the lines starting with "{" are
   ''' left out and "}" ends it.
   ''' </summary>
   Private Function mFunLeBloco() As String()
      Dim vBloco(0) As String
      Dim upd_Conf As String = ""

      Do While mFunLeLinha(upd_Conf)
         If Trim(upd_Conf) = "}" Then Exit Do
         If Mid(Trim(upd_Conf), 1, 1) <> "{" Then
            ReDim Preserve vBloco(UBound(vBloco) + 1)
            vBloco(UBound(vBloco) - 1) = upd_Conf
         End If
      Loop
      Return vBloco
   End Function

   ''' <summary>
   ''' Blanks the first "(" and the first ")" of a layout line, so it reads as a plain comma list.
   ''' </summary>
   Private Function mFunTiraParenteses(ByVal vLinha As String) As String
      If InStr(vLinha, ")") > 0 Then Mid(vLinha, InStr(vLinha, ")"), 1) = " "
      If InStr(vLinha, "(") > 0 Then Mid(vLinha, InStr(vLinha, "("), 1) = " "
      Return vLinha
   End Function


   ''' <summary>
   ''' Takes the page's graphics with the point as page unit (Mono's printer surface is in
   ''' points whatever DPI it reports, so no scale from the device resolution) and its
   ''' height in points (PageBounds are in hundredths of an inch).
   ''' </summary>
   Private Sub mSubPreparaPagina(ByVal e As PrintPageEventArgs)
      gGraf = e.Graphics
      gGraf.PageUnit = GraphicsUnit.Point
      gGraf.ResetTransform()
      gPageHeight = e.PageBounds.Height * 72 / 100
   End Sub

   '*****************************************************************************
   ' Texto
   '*****************************************************************************
   ''' <summary>
   ''' The current font, sized in world units (points).
   ''' </summary>
   Private Function mFunFonte() As Font
      Return New Font(gsFont_name, gsFont_size, gsFontStyle, GraphicsUnit.World)
   End Function

   ''' <summary>
   ''' Size of vTexto in points with the current font, trailing spaces included.
   ''' </summary>
   Private Function mFunMede(ByVal vTexto As String) As SizeF
      Using f As Font = mFunFonte(), vFmt As StringFormat = mFunFormato()
         Return gGraf.MeasureString(vTexto, f, New PointF(0, 0), vFmt)
      End Using
   End Function

   Private Function mFunFormato() As StringFormat
      Dim vFmt As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
      vFmt.FormatFlags = vFmt.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
      Return vFmt
   End Function

   ''' <summary>
   ''' Draws vTexto with its base line at gsPos, as the PDF version does.
   ''' </summary>
   Private Sub mSubEscreve(ByVal vTexto As String)
      Using f As Font = mFunFonte(), vFmt As StringFormat = mFunFormato()
         Dim vAscent As Single = f.Size * f.FontFamily.GetCellAscent(f.Style) / f.FontFamily.GetEmHeight(f.Style)
         gGraf.DrawString(vTexto, f, gsBrush, gsPos.X, gsPos.Y - vAscent, vFmt)
      End Using
   End Sub

   ''' <summary>
   ''' PRINT and PRINTB: row, column, width, alignment and text. The text is wrapped to the width
   ''' and each line is drawn one text height below the previous one; PRINT drops trailing spaces.
   ''' </summary>
   Private Sub mSubPrintTexto(ByVal mParametro As String, ByVal vFlaRTrim As Boolean)
      Dim pos_y As Single
      Dim pos_x As Single
      Dim pos_w As Single
      Dim vAlinha As String
      Dim msFrase As String
      Dim mFrase As String
      Dim iConta As Integer = 0

      pos_y = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup
      pos_x = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
      pos_w = Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix
      vAlinha = mFunTrataFuncao(mFunPegaParametro(mParametro))
      msFrase = mSubQuebraTexto(mFunTrataFuncao(mFunPegaParametro(mParametro)), pos_w)
      If vFlaRTrim Then msFrase = RTrim(msFrase)

      Dim llsize As SizeF = mFunMede("A")

      Do While msFrase <> ""
         If InStr(msFrase, vbCrLf) > 0 Then
            mFrase = Mid(msFrase, 1, InStr(msFrase, vbCrLf) - 1)
            msFrase = Mid(msFrase, InStr(msFrase, vbCrLf) + 2)
         Else
            mFrase = msFrase
            msFrase = ""
         End If

         gsPos.Y = pos_y + (iConta * llsize.Height) + llsize.Height * 0.8

         Dim fSize As SizeF = mFunMede(mFrase)
         If vAlinha = "L" Then
            gsPos.X = pos_x
            ' A left-aligned line still wider than the box is cut where it fits.
            If fSize.Width > pos_w Then
               mSubEscreve(Mid(mFrase, 1, mFunPegaComp(mFrase, pos_w)))
            Else
               mSubEscreve(mFrase)
            End If
         ElseIf vAlinha = "R" Then
            gsPos.X = pos_x + (pos_w - fSize.Width)
            mSubEscreve(mFrase)
         Else
            gsPos.X = pos_x + (pos_w - fSize.Width) / 2
            mSubEscreve(mFrase)
         End If
         iConta = iConta + 1
      Loop
   End Sub


   ''' <summary>
   ''' Evaluates one script expression and returns its value, drawing on the current page for the
   ''' drawing functions. A quoted token returns its text; a token without "(" returns itself, or
   ''' the variable's value when it starts with @; NAME(args) runs the function NAME (names in
   ''' upper case; an unknown name returns Nothing). Same functions and meaning as in
   ''' ModImprime_PDF; modImprime.mFunPegaParametro also calls it to evaluate "+" expressions.
   ''' </summary>
   Public Function mFunTrataFuncao(ByVal mFuncao As String) As Object
      Dim iVal As Integer
      Dim mParam As Object
      Dim mFuncao_wrk As Object
      Dim mParametro As String
      Dim i As Integer

      If Mid(Trim(mFuncao), 1, 1) = Chr(34) Then
         mParam = Mid(Trim(mFuncao), 2)
         If Len(mParam) Then
            If Mid(mParam, Len(mParam), 1) = Chr(34) Then mParam = Mid(mParam, 1, Len(mParam) - 1)
         Else
            mParam = ""
         End If
         Return mParam
      End If

      If InStr(mFuncao, "(") > 0 Then
         mFuncao_wrk = UCase(Trim(Mid(mFuncao, 1, InStr(mFuncao, "(") - 1)))
         mParametro = Trim(Mid(mFuncao, InStr(mFuncao, "(") + 1))
         mParametro = Mid(mParametro, 1, Len(mParametro) - 1)
      Else
         mFuncao_wrk = Trim(mFuncao)
         If Mid(mFuncao_wrk, 1, 1) = "@" Then
            mSubRetornaValorVariavel(Mid(mFuncao_wrk, 2), mFuncao_wrk, iVal)
         End If
         Return mFuncao_wrk
      End If

      mFunTrataFuncao = Nothing

      Select Case mFuncao_wrk
         Case "SETPRINT", "SETPRINTOLD"

         Case "PRINT"
            mSubPrintTexto(mParametro, True)

         Case "PRINTB"
            mSubPrintTexto(mParametro, False)

         Case "PRINTC"
            ' One line only: CR becomes a space, LF is dropped; for R and C the box is pos_w
            ' times the width of "A".
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Integer
            Dim txt As String
            Dim linha_w As String
            Dim vParam As String

            pos_y = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup
            pos_x = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_w = CInt(Val(mFunTrataFuncao(mFunPegaParametro(mParametro))))
            vParam = mFunTrataFuncao(mFunPegaParametro(mParametro))
            txt = mFunTrataFuncao(mFunPegaParametro(mParametro))
            Dim llsize As SizeF = mFunMede("A")
            linha_w = Mid(txt, 1, mFunPegaComp(txt, pos_w * llsize.Width))
            linha_w = gFunStrSubstitui(linha_w, Chr(13), " ")
            linha_w = gFunStrSubstitui(linha_w, Chr(10), "")

            gsPos.Y = pos_y + llsize.Height * 0.8

            If vParam = "L" Then
               gsPos.X = pos_x
            ElseIf vParam = "R" Then
               gsPos.X = pos_x + (pos_w * llsize.Width) - mFunMede(linha_w).Width
            Else
               gsPos.X = pos_x + ((pos_w * llsize.Width) - mFunMede(linha_w).Width) / 2
            End If
            mSubEscreve(linha_w)

         Case "ADDVALOR"
            Dim atributo As String
            Dim valor As Object
            Dim valor1 As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))
            valor1 = mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))
            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), mFunStr(Val(valor) + Val(valor1)))

         Case "ADDVALORSTR"
            Dim atributo As String
            Dim valor As Object
            Dim valor1 As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(mFunPegaParametro(mParametro))
            valor1 = mFunTrataFuncao(mFunPegaParametro(mParametro))
            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), valor + valor1)

         Case "SUBVALOR"
            Dim atributo As String
            Dim valor As Object
            Dim valor1 As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(mFunPegaParametro(mParametro))
            valor1 = mFunTrataFuncao(mFunPegaParametro(mParametro))
            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), Str(Val(Str(valor)) - Val(Str(valor1))))

         Case "DEFINEMARGEM"
            ' Top, left, bottom, right in centimetres, kept in points.
            gMargSup = CSng(Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix)
            gMargEsq = CSng(Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix)
            gMargInf = CSng(Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix)
            gMargDir = CSng(Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix)

         Case "SETVALOR"
            Dim atributo As String
            Dim valor As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(mFunPegaParametro(mParametro))
            ' Dates stay Date values, so FORMAT can apply date masks later.
            If Not Information.VarType(valor) = VariantType.Date Then valor = mFunStr(valor)
            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), valor)

         Case "NEWPAGE"
            ' The footer goes on the page being closed; PrintPage then asks for the next one.
            mSubPrintFooter()
            gHasMorePages = True
            gPag += 1
            gsPos.Y = 0
            mSubAtualizaStatus()

         Case "LOADPICTURE"
            Dim pName As String
            pName = mFunTrataFuncao(mFunPegaParametro(mParametro))
            ' A name without a backslash is looked up in the application folder.
            If InStr(pName, "\") = 0 Then pName = My.Application.Info.DirectoryPath & "\" & pName
            If Dir(pName) <> "" Then
               gsPicture = Image.FromFile(pName)
               gFlaLoadPic = True
            End If

         Case "PRINTPICTURE"
            ' x before y; the picture keeps its proportions within the height and then the width
            ' limit (0 = no limit).
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Single
            Dim pos_h As Single
            Dim vRet As Rectangle

            pos_x = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup
            pos_w = Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix
            pos_h = Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix

            If gFlaLoadPic Then
               Dim oy As Single = gsPicture.Height
               Dim ox As Single = gsPicture.Width

               If pos_h <> 0 Then
                  If oy > pos_h Then
                     vRet.Height = pos_h
                     vRet.Width = (ox * pos_h) / oy
                  Else
                     vRet.Height = oy
                     vRet.Width = ox
                  End If
               End If
               If pos_w <> 0 Then
                  If ox > pos_w Then
                     vRet.Width = pos_w
                     vRet.Height = (oy * pos_w) / ox
                  Else
                     vRet.Width = ox
                     vRet.Height = oy
                  End If
               End If
               vRet.X = pos_x
               vRet.Y = pos_y
               gGraf.DrawImage(gsPicture, vRet)
            End If

         Case "PRINTGRID"
            ' One cell of the current grid record: offset in the column, width, alignment and
            ' text. Returns the number of lines drawn, which moves the grid's row.
            Dim mParam_mem As String = mParametro
            Dim pos_x As Single
            Dim pos_w As Single
            Dim pos_col As Single
            Dim vAlinha As String
            Dim vFrase As String
            Dim mFrase As String
            Dim sLinha As String
            Dim iConta As Integer = 0

            msLinComando_Acao = ""

            pos_x = Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix
            pos_w = Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) * gCen2Pix
            vAlinha = mFunTrataFuncao(mFunPegaParametro(mParametro))
            vFrase = mSubQuebraTexto(mFunTrataFuncao(mFunPegaParametro(mParametro)), pos_w)
            mFrase = vFrase

            Do While mFrase <> ""
               If InStr(mFrase, vbCrLf) > 0 Then
                  sLinha = Mid(mFrase, 1, InStr(mFrase, vbCrLf) - 1)
                  mFrase = Mid(mFrase, InStr(mFrase, vbCrLf) + 2)
               Else
                  sLinha = mFrase
                  mFrase = ""
               End If

               'Verifica a quantidade de linhas excedido
               If gMargSup + gGridLinIni + ((gGridRow - 1) + iConta) * gGridLinTam > gPageHeight - gMargInf - gnTamFooter Then

                  If gGridOutline = 1 Then
                     ' Closes the column separators and draws the bottom line at the last Y.
                     Dim pY_Ant As Single = gsPos.Y
                     For i = 0 To UBound(gGridPosCol) - 1
                        gGraf.DrawLine(gsLinePen, gGridPosCol(i) + gMargEsq, gMargSup + gGridLinIni + ((gLinOld - 1) * gGridLinTam), gGridPosCol(i) + gMargEsq, pY_Ant)
                     Next i
                     gGraf.DrawLine(gsLinePen, gGridColIni + gMargEsq, pY_Ant, gGridColTam + gMargEsq, pY_Ant)
                  End If

                  'Faz uma quebra de pagina
                  mSubPrintFooter()
                  gHasMorePages = True
                  gPag += 1
                  mSubAtualizaStatus()

                  ' The rest of the cell goes to SysLinText and is printed on the next page in
                  ' the same column, offset, width and alignment.
                  msLinComando_Acao = "PrintGrid(" & mFunPegaParametro(mParam_mem)
                  msLinComando_Acao = msLinComando_Acao & "," & mFunPegaParametro(mParam_mem)
                  msLinComando_Acao = msLinComando_Acao & "," & mFunPegaParametro(mParam_mem)
                  msLinComando_Acao = msLinComando_Acao & ", @SysLinText) "
                  mSubArmazenaValorVariavel("SysLinText", sLinha + mFrase)

                  Return iConta + 1
               End If

               gsPos.Y = gMargSup + gGridLinIni + (((gGridRow - 1) + iConta) * gGridLinTam)
               gsPos.Y = gsPos.Y + (mFunMede("A").Height * 0.8)

               ' Column start + (column - 1) * column width + offset.
               pos_col = gGridColIni + ((gGridCol - 1) * gGridColTam) + pos_x

               If vAlinha = "L" Then
                  gsPos.X = pos_col + gMargEsq
               ElseIf vAlinha = "R" Then
                  gsPos.X = pos_col + pos_w - mFunMede(vFrase).Width + gMargEsq
               Else
                  gsPos.X = pos_col + ((pos_w - mFunMede(vFrase).Width) / 2) + gMargEsq
               End If
               mSubEscreve(sLinha)

               iConta = iConta + 1
            Loop
            Return iConta

         Case "LINE"
            ' x1, y1, x2, y2 in centimetres, margins on both ends.
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Single
            Dim pos_h As Single

            pos_x = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup
            pos_w = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_h = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup

            gGraf.DrawLine(gsLinePen, pos_x, pos_y, pos_w, pos_h)
            ' Y is left one text line above the end point, as in the PDF.
            gsPos.Y = pos_h - mFunMede("A").Height

         Case UCase("PrintCodBarra"), UCase("PrintCodBarra_new")
            ' PrintCodBarra(col, row, code, width) and PrintCodBarra_new(col, row, code, width,
            ' height), in centimetres; a size of 0 falls back to 12 x 1.3 cm.
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Single
            Dim pos_h As Single = 0
            Dim vCodBarra As String

            pos_x = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup
            vCodBarra = mFunTrataFuncao(mFunPegaParametro(mParametro))
            pos_w = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix
            If mFuncao_wrk = UCase("PrintCodBarra_new") Then
               pos_h = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix
            End If
            mPrintCodBarra(vCodBarra, pos_x, pos_y, pos_w, pos_h)

         Case "BOX"
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_x2 As Single
            Dim pos_y2 As Single

            pos_x = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup
            pos_x2 = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargEsq
            pos_y2 = Val(mFunStr(mFunTrataFuncao(mFunPegaParametro(mParametro)))) * gCen2Pix + gMargSup

            If Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) > 0 Then
               gGraf.DrawRectangle(gsLinePen, pos_x, pos_y, pos_x - pos_x2, pos_y - pos_y2)
            Else
               gGraf.DrawRectangle(gsLinePen, pos_x, pos_y, pos_x2 - pos_x, pos_y2 - pos_y)
            End If

         Case "FORMAT"
            Dim mFormat As Object
            Dim TipoMascara As String

            mFormat = mFunTrataFuncao(mFunPegaParametro(mParametro))
            TipoMascara = mFunTrataFuncao(mFunPegaParametro(mParametro))
            If InStr(TipoMascara, "CGC") > 0 Or InStr(TipoMascara, "CPF") > 0 Then
               Return gFunFormataCGCCPF(mFormat)
            End If

            ' The script's VB6 masks are rewritten for .NET: nn minutes, YYYY year, mm month.
            If InStr(TipoMascara, ":nn") Then
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, ":nn") - 1) & ":mm" & Mid(TipoMascara, InStr(TipoMascara, ":nn") + 3)
            End If
            If InStr(TipoMascara, ":NN") Then
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, ":NN") - 1) & ":mm" & Mid(TipoMascara, InStr(TipoMascara, ":NN") + 3)
            End If
            If InStr(TipoMascara, "/YYYY") Then
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, "/YYYY") - 1) & "/yyyy" & Mid(TipoMascara, InStr(TipoMascara, "/YYYY") + 5)
            End If
            If InStr(TipoMascara, "/mm") Then
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, "/mm") - 1) & "/MM" & Mid(TipoMascara, InStr(TipoMascara, "/mm") + 3)
            End If
            If Left(TipoMascara, 2) = "DD" Then TipoMascara = "dd" & Mid(TipoMascara, 3)

            If Trim(TipoMascara) = "" Then
               Return mFormat
            ElseIf TipoMascara = "#,##0.00" Then
               Return Format(Val(mFormat), "##,##0.00")
            ElseIf InStr(TipoMascara, "@") > 0 Then
               Return gFunFormataMASK(CStr(mFormat), TipoMascara)
            ElseIf TipoMascara = "#,##0" Then
               Return Format(Val(mFormat), "#,##0")
            ElseIf TipoMascara = "#000" Then
               Return Trim(Val(mFormat))
            ElseIf TipoMascara = New String("0"c, Len(Trim(TipoMascara))) Then
               If IsNumeric(mFormat) Then Return Format(Val(mFormat), New String("0"c, Len(Trim(TipoMascara))))
            ElseIf (InStr(TipoMascara, "#") > 0 Or InStr(TipoMascara, "0") > 0) And InStr(TipoMascara, ".") = 0 And InStr(TipoMascara, ",") = 0 Then
               Return gFunFormataMASK(CStr(mFormat), TipoMascara)
            ElseIf InStr(TipoMascara, "0%") > 0 Then
               Return Format(Val(mFormat), TipoMascara)
            Else
               Return Format(mFormat, TipoMascara)
            End If

         Case "TRIM"
            Return Trim(mFunTrataFuncao(mFunPegaParametro(mParametro)))

         Case "STUFF"
            ' Alignment, width and text: the result is exactly width characters.
            Dim eixo As String
            Dim espaco As Integer
            Dim frase As String

            eixo = mFunTrataFuncao(mFunPegaParametro(mParametro))
            espaco = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))
            frase = Trim(mFunTrataFuncao(mFunPegaParametro(mParametro)))

            If espaco > Len(frase) Then
               If eixo = "R" Then
                  Return Space(espaco - Len(frase)) & frase
               ElseIf eixo = "C" Then
                  Dim centro As Integer = Int((espaco - Len(frase)) / 2)
                  Return Space(centro) & frase & Space(espaco - Len(frase) - centro)
               Else
                  Return frase & Space(espaco - Len(frase))
               End If
            Else
               Return Mid(frase, 1, espaco)
            End If

         Case "MID"
            Dim mFormat As String
            Dim mint As Integer
            Dim espaco As Integer

            mFormat = mFunTrataFuncao(mFunPegaParametro(mParametro))
            mint = mFunTrataFuncao(mFunPegaParametro(mParametro))
            espaco = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))
            Return Mid(mFormat, mint, espaco)

         Case "COMPARA", "STRCOMPARA"
            ' 1 or 0 for IIF. Operator: 1 or "=", 2 or ">", 3 or "<", 4 or "<>". COMPARA compares
            ' =, > and < as numbers (Val); STRCOMPARA compares as text.
            Dim c_par1 As Object
            Dim c_par2 As Object
            Dim C_Sinal As String
            Dim Parametro1 As String = mFunPegaParametro(mParametro)
            Dim parametro2 As String = mFunPegaParametro(mParametro)
            Dim parametro3 As String = mFunPegaParametro(mParametro)

            c_par1 = mFunTrataFuncao(Parametro1)
            c_par2 = mFunTrataFuncao(parametro2)
            C_Sinal = mFunTrataFuncao(parametro3)
            If IsDBNull(c_par1) Then c_par1 = ""

            Dim vComp As Integer
            If mFuncao_wrk = "STRCOMPARA" Then
               vComp = String.CompareOrdinal(c_par1 & "", c_par2 & "")
            Else
               vComp = Val(c_par1 & "").CompareTo(Val(c_par2 & ""))
            End If

            If (Val(C_Sinal) = 1 Or C_Sinal = "=") And vComp = 0 Then
               Return 1
            ElseIf (Val(C_Sinal) = 2 Or C_Sinal = ">") And vComp > 0 Then
               Return 1
            ElseIf (Val(C_Sinal) = 3 Or C_Sinal = "<") And vComp < 0 Then
               Return 1
            ElseIf (Val(C_Sinal) = 4 Or C_Sinal = "<>") And c_par1 & "" <> c_par2 & "" Then
               Return 1
            Else
               Return 0
            End If

         Case "IIF"
            ' Runs the second argument when the condition is 1, the third otherwise.
            Dim mExpCondicao As Integer
            Dim mValor As Object

            mExpCondicao = mFunTrataFuncao(mFunPegaParametro(mParametro))
            If mExpCondicao = 1 Then
               mValor = mFunTrataFuncao(mFunPegaParametro(mParametro))
            Else
               mFunPegaParametro(mParametro)
               mValor = mFunTrataFuncao(mFunPegaParametro(mParametro))
            End If
            Return mValor

         Case "VALOREXTENSO"
            ' Amount in words, padded with asterisks to the given length.
            Dim c_Param As Object
            Dim Cont_cas As Integer
            Dim frase As String
            Dim auxnum As Decimal

            c_Param = mFunTrataFuncao(mFunPegaParametro(mParametro))
            auxnum = Val(gFunStrSubstitui(c_Param, ",", "."))
            Cont_cas = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))
            frase = Trim(UCase(gFunExtenso(Trim(auxnum))))
            If Cont_cas > Len(frase) Then frase = frase & New String("*"c, Cont_cas - Len(frase))
            Return frase

         Case "CURRENTY"
            Return gsPos.Y / gCen2Pix

         Case "CURRENTX"
            Return gsPos.X / gCen2Pix

         Case "QUERY"
            'Query(<Nome do tableDef>,<Nome Coluna>)
            If Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then
               Dim nometble As Object = mFunTrataFuncao(mFunPegaParametro(mParametro))
               Dim nomecol As Object = mFunTrataFuncao(mFunPegaParametro(mParametro))
               Return gFunMostra_tbl(gPrtQuery, nometble, nomecol)
            End If

         Case "FONTNAME"
            Dim mFont As String = mFunTrataFuncao(mFunPegaParametro(mParametro))
            ' A font the system replaces by another one is not taken.
            Using pFont As New Font(mFont, gsFont_size, gsFontStyle)
               If pFont.Name = mFont Then gsFont_name = mFont
            End Using

         Case "FONTSIZE"
            gsFont_size = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))

         Case "FONTBOLD", "FONTITALIC", "FONTUNDERLINE"
            Dim vLiga As Boolean = Val(mFunTrataFuncao(mFunPegaParametro(mParametro))) <> 0
            If mFuncao_wrk = "FONTBOLD" Then
               gsFont_bold = vLiga
            ElseIf mFuncao_wrk = "FONTITALIC" Then
               gsFont_italic = vLiga
            Else
               gsFont_underline = vLiga
            End If
            ' The style is rebuilt from the three flags, so one change keeps the other two.
            gsFontStyle = FontStyle.Regular
            If gsFont_bold Then gsFontStyle = gsFontStyle Or FontStyle.Bold
            If gsFont_italic Then gsFontStyle = gsFontStyle Or FontStyle.Italic
            If gsFont_underline Then gsFontStyle = gsFontStyle Or FontStyle.Underline

         Case "NOW"
            Return Now

         Case "PAGE"
            Return gPag

         Case "STRING"
            Dim iCont As Integer = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))
            Dim mFrase As String = mFunTrataFuncao(mFunPegaParametro(mParametro))
            Return New String(CChar(mFrase), iCont)

         Case "TAB"
            Return ControlChars.Tab

         Case "NL"
            Return vbNewLine

         Case UCase("ClipboardSetText")
            Clipboard.SetText(CStr(mFunTrataFuncao(mFunPegaParametro(mParametro))))

         Case "MSGBOX"
            MsgBox(CStr(mFunTrataFuncao(mFunPegaParametro(mParametro))))
      End Select
   End Function

   Private Sub mSubAtualizaStatus()
      If Not frmGENStatus.mnCancel Then
         frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
         frmGENStatus.Refresh()
         Application.DoEvents()
      End If
   End Sub

   ''' <summary>
   ''' Interleaved 2 of 5 bar code at (vX, vY) points; width 0 gives 12 cm and height 0 gives
   ''' 1.3 cm. Drawn 0.73 of the image width, as in ModImprime_PDF.
   ''' </summary>
   Private Sub mPrintCodBarra(ByVal vCodBarra As String, ByVal vX As Single, ByVal vY As Single, _
                              Optional ByVal vLar As Single = 0, Optional ByVal vAlt As Single = 0)
      Dim bcCode As New BarcodeLib.Barcode
      Dim vImg As Image

      If vAlt = 0 Then vAlt = 1.3 * gCen2Pix
      If vLar = 0 Then vLar = 12 * gCen2Pix

      Try
         vImg = bcCode.Encode(BarcodeLib.TYPE.Interleaved2of5, vCodBarra.Trim, Color.Black, Color.White, vLar, vAlt)
         gGraf.DrawImage(vImg, New RectangleF(vX, vY, vImg.Width * 0.73, vImg.Height))
      Catch err As Exception
         MessageBox.Show(err.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Runs a { } block line by line until "}" or the end of the script. Returns False as soon as
   ''' a line asks for a page break; the next page resumes reading after that line.
   ''' </summary>
   Private Function mSubInterpImpressao() As Boolean
      Dim upd_Conf As String = ""

      mmPrintLinha_Acao = "mSubInterpImpressao"

      Do While mFunLeLinha(upd_Conf)
         If Trim(upd_Conf) = "}" Then Exit Do
         If Mid(Trim(upd_Conf), 1, 1) = "{" Then Continue Do

         ' Address sections of the customer sheet (matched exactly): see mFunSecaoEndereco.
         If upd_Conf = "Endereço de Cobrança" Then upd_Conf = mFunSecaoEndereco("CB", "Dados de Entrega")
         If upd_Conf = "Dados de Entrega" Then upd_Conf = mFunSecaoEndereco("EN", "Dados da Transportadora")

         Try
            mFunTrataFuncao(upd_Conf)
            If gHasMorePages Then Return False
         Catch e As Exception
            MsgBox("Erro na linha: " & upd_Conf)
         End Try
      Loop
      Return True
   End Function

   ''' <summary>
   ''' A section marker line was read: when the record set has an address of type vTipo (CB
   ''' billing, EN delivery) from the current record on, the section's print line (next line) is
   ''' returned, with the delivery mode written out in place of FlaEnt; otherwise the lines up to
   ''' the next section marker vProxima are skipped and the marker is returned. The record moves
   ''' one past the address either way.
   ''' </summary>
   Private Function mFunSecaoEndereco(ByVal vTipo As String, ByVal vProxima As String) As String
      Dim upd_Conf As String = ""
      Dim oExiste As Boolean = False

      If gPrtQuery.Columns.Contains("TipoEnd") Then
         Do While gPrtQuery_cur <= gPrtQuery.Rows.Count - 1
            If gPrtQuery.Rows(gPrtQuery_cur).Item("TipoEnd").ToString = vTipo Then
               oExiste = True
               Exit Do
            End If
            gPrtQuery_cur = gPrtQuery_cur + 1
         Loop
      End If

      If oExiste Then
         mFunLeLinha(upd_Conf)
         If vTipo = "EN" And InStr(upd_Conf, "FlaEnt") > 0 Then
            Dim vFlaEnt As String
            If Val(gPrtQuery.Rows(gPrtQuery_cur).Item("FlaEnt").ToString) = 0 Then
               vFlaEnt = "Cliente Retira"
            ElseIf Val(gPrtQuery.Rows(gPrtQuery_cur).Item("FlaEnt").ToString) = 1 Then
               vFlaEnt = "Transportadora Indicada"
            Else
               vFlaEnt = "Fabrica Entrega"
            End If
            upd_Conf = Mid(upd_Conf, 1, InStr(upd_Conf, "FlaEnt") - 11) & """" & vFlaEnt & """" & ")"
         End If
      Else
         Do While upd_Conf <> vProxima
            If Not mFunLeLinha(upd_Conf) Then Exit Do
         Loop
      End If
      gPrtQuery_cur = gPrtQuery_cur + 1
      Return upd_Conf
   End Function

   ''' <summary>
   ''' Prints the records of gPrtQuery from gPrtQuery_cur as a grid. A fresh call reads the layout
   ''' line (column start, column width, columns, row start, row height, rows, outline, separator
   ''' positions; centimetres) and the { } block run for each record. Returns False when a page
   ''' break stopped it; the record is then finished on the next page.
   ''' </summary>
   Private Function mSubInterpImpressaoGrid(ByVal vContinue As Boolean) As Boolean
      Dim upd_Conf As String = ""
      Dim Parametro As String

      mmPrintLinha_Acao = "mSubInterpImpressaoGrid"

      If Not vContinue Then
         If Not mFunLeLinha(upd_Conf) Then Return True
         upd_Conf = mFunTiraParenteses(upd_Conf)

         gGridColIni = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
         gGridColTam = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
         gGridQtdCol = CInt(Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))))
         gGridLinIni = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
         gGridLinTam = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
         gGridQtdLin = CInt(Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))))
         gGridOutline = CInt(Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))))

         ' Column separators, read only with the outline on.
         ReDim gGridPosCol(0)
         If gGridOutline = 1 Then
            Parametro = gFunPegaPalDelimitado(upd_Conf, ",")
            While Parametro <> ""
               ReDim Preserve gGridPosCol(UBound(gGridPosCol) + 1)
               gGridPosCol(UBound(gGridPosCol) - 1) = Val(Parametro) * gCen2Pix
               Parametro = gFunPegaPalDelimitado(upd_Conf, ",")
            End While
         End If

         mmPrintLinha = mFunLeBloco()
         mnGridLin = 0
      End If

      gGridCol = 1
      gGridRow = 1

      If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then Return True

      If gGridOutline = 1 Then
         ' Lines run half a text height above the rows.
         Dim cpy As Single = gMargSup + gGridLinIni - mFunMede("A").Height / 2
         gGraf.DrawLine(gsLinePen, gGridColIni + gMargEsq, cpy, gGridColTam + gMargEsq, cpy)
      End If

      Do While Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1
         If frmGENStatus.mnCancel Then Return True

         Dim aFraco As Integer = 1
         Dim aFracoMax As Integer

         ' A cell cut by the previous page break is finished first, below the header.
         If msLinComando_Acao <> "" Then
            mSubPrintHeader()
            gGridRow = 1
            Try
               aFracoMax = CInt(mFunTrataFuncao(msLinComando_Acao))
               If aFraco < aFracoMax Then aFraco = aFracoMax
               If gHasMorePages Then Return False
            Catch e As Exception
               MsgBox("Erro na linha: " & msLinComando_Acao)
               Return True
            End Try
         End If

         For x As Integer = mnGridLin To UBound(mmPrintLinha) - 1
            If Trim(mmPrintLinha(x)) <> "" Then
               Try
                  aFracoMax = Val(mFunTrataFuncao(mmPrintLinha(x)) & "")
                  If aFraco < aFracoMax Then aFraco = aFracoMax
                  If gHasMorePages Then
                     mnGridLin = x + 1
                     Return False
                  End If
               Catch e As Exception
                  MsgBox("Erro na linha: " & mmPrintLinha(x))
                  Return True
               End Try
            End If
         Next x
         mnGridLin = 0

         ' The next record moves down by the most lines any cell of this one used.
         gLinOld = gGridRow
         gGridRow = gGridRow + aFraco

         If gGridOutline = 1 Then
            Dim vMeiaAlt As Single = mFunMede("A").Height / 2
            Dim cpy1 As Single = gMargSup + gGridLinIni + ((gLinOld - 1) * gGridLinTam) - vMeiaAlt
            Dim cpy2 As Single = gMargSup + gGridLinIni + ((gGridRow - 1) * gGridLinTam) - vMeiaAlt

            For iCol As Integer = 0 To UBound(gGridPosCol) - 1
               gGraf.DrawLine(gsLinePen, gGridPosCol(iCol) + gMargEsq, cpy1, gGridPosCol(iCol) + gMargEsq, cpy2)
            Next iCol

            gsPos.Y = cpy2
            If cpy2 + vMeiaAlt < gPageHeight - gMargInf - gnTamFooter Then
               gGraf.DrawLine(gsLinePen, gGridColIni + gMargEsq, cpy2, gGridColTam + gMargEsq, cpy2)
            End If
         End If

         ' With a row count, a full column moves printing to the next column.
         If gGridRow > gGridQtdLin And gGridQtdLin > 0 Then
            gGridRow = 1
            gGridCol = gGridCol + 1
         End If

         gPrtQuery_cur = gPrtQuery_cur + 1
      Loop

      Return True
   End Function

   ''' <summary>
   ''' Runs the next { } block once per record of gPrtQuery from gPrtQuery_cur; same resume rule as
   ''' the grid.
   ''' </summary>
   Private Function mSubInterpImpressaoWhile(ByVal vContinue As Boolean) As Boolean
      mmPrintLinha_Acao = "mSubInterpImpressaoWhile"

      If Not vContinue Then
         mmPrintLinha = mFunLeBloco()
         mnWhileLin = 0
      End If

      Do While Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1
         If frmGENStatus.mnCancel Then Return True

         For x As Integer = mnWhileLin To UBound(mmPrintLinha) - 1
            Try
               mFunTrataFuncao(mmPrintLinha(x))
               If gHasMorePages Then
                  mnWhileLin = x + 1
                  Return False
               End If
            Catch e As Exception
               MsgBox("Erro na linha: " & mmPrintLinha(x))
               Return True
            End Try
         Next x
         mnWhileLin = 0

         gPrtQuery_cur = gPrtQuery_cur + 1
      Loop

      mnWhileLin = 0
      Return True
   End Function

   ''' <summary>
   ''' Header: a line with its height in centimetres and a { } block, drawn now and again on every
   ''' page where an interrupted block resumes.
   ''' </summary>
   Private Sub mSubInterpImpressaoHeader()
      Dim upd_Conf As String = ""

      If Not mFunLeLinha(upd_Conf) Then Exit Sub
      gnTamHeader = Val(gFunPegaPalDelimitado(mFunTiraParenteses(upd_Conf), ","))
      mmPrintHeader = mFunLeBloco()
      mSubPrintHeader()
   End Sub

   ''' <summary>
   ''' Footer: a line with its height in centimetres (kept in points) and a { } block, drawn at
   ''' each page break.
   ''' </summary>
   Private Sub mSubInterpImpressaoFooter()
      Dim upd_Conf As String = ""

      If Not mFunLeLinha(upd_Conf) Then Exit Sub
      gnTamFooter = Val(gFunPegaPalDelimitado(mFunTiraParenteses(upd_Conf), ",")) * gCen2Pix
      mmPrintFooter = mFunLeBloco()
   End Sub

   Private Sub mSubPrintFooter()
      mSubExecutaBloco(mmPrintFooter)
   End Sub

   Private Sub mSubPrintHeader()
      mSubExecutaBloco(mmPrintHeader)
   End Sub

   ''' <summary>
   ''' Runs stored commands; a failing command is shown and stops the rest.
   ''' </summary>
   Private Sub mSubExecutaBloco(ByVal vBloco() As String)
      Dim i As Integer
      Try
         For i = 0 To UBound(vBloco) - 1
            mFunTrataFuncao(vBloco(i))
         Next i
      Catch e As Exception
         MsgBox("Erro na linha: " & vBloco(i))
      End Try
   End Sub

   ''' <summary>
   ''' #PRINTLABEL: prints the records of gPrtQuery from gPrtQuery_cur as labels, one record per
   ''' label. The next script line gives the sheet layout in centimetres (first label left, label
   ''' pitch across, labels across, first label top, label pitch down, labels down) and the
   ''' following { } block the commands of one label, with positions relative to the label. The
   ''' labels go to the printer of the running print job, or to the printer the user picks when
   ''' the report is being saved as PDF.
   ''' </summary>
   Public Sub mSubInterpImpressaoLabel()
      Dim upd_Conf As String = ""

      If Not mFunLeLinha(upd_Conf) Then Exit Sub
      upd_Conf = mFunTiraParenteses(upd_Conf)
      gLabColIni = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
      gLabColTam = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
      gLabQtdCol = Math.Max(1, CInt(Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ","))))))
      gLabLinIni = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
      gLabLinTam = Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ",")))) * gCen2Pix
      gLabQtdLin = Math.Max(1, CInt(Val(mFunStr(mFunTrataFuncao(gFunPegaPalDelimitado(upd_Conf, ","))))))
      mmPrintLabel = mFunLeBloco()

      If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then Exit Sub

      Dim vPrint As New PrintDocument
      If gPrinter IsNot Nothing Then
         vPrint.PrinterSettings = gPrinter
      Else
         Dim vPrinter As New PrintDialog
         vPrinter.Document = vPrint
         vPrinter.UseEXDialog = True
         If Not (vPrinter.ShowDialog() = DialogResult.OK) Then Exit Sub
      End If

      ' The labels have their own pages; the page being drawn (if any) is put back afterwards.
      Dim vGraf As Graphics = gGraf
      Dim vPageHeight As Single = gPageHeight
      Dim vPos As PointF = gsPos
      Dim vMorePages As Boolean = gHasMorePages
      gLabMargSup = gMargSup
      gLabMargEsq = gMargEsq

      vPrint.DocumentName = "Etiquetas"
      vPrint.PrintController = New StandardPrintController
      AddHandler vPrint.PrintPage, AddressOf mSubPrintLabelPage
      Try
         vPrint.Print()
      Catch ex As Exception
         MsgBox(ex.Message)
      End Try

      gMargSup = gLabMargSup
      gMargEsq = gLabMargEsq
      gGraf = vGraf
      gPageHeight = vPageHeight
      gsPos = vPos
      gHasMorePages = vMorePages
   End Sub

   ''' <summary>
   ''' One sheet of labels: across, then down; the label's corner is added to the margins while
   ''' its commands run.
   ''' </summary>
   Private Sub mSubPrintLabelPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
      mSubPreparaPagina(e)

      For vLin As Integer = 1 To gLabQtdLin
         For vCol As Integer = 1 To gLabQtdCol
            If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Or frmGENStatus.mnCancel Then
               e.HasMorePages = False
               Exit Sub
            End If
            gMargEsq = gLabMargEsq + gLabColIni + (vCol - 1) * gLabColTam
            gMargSup = gLabMargSup + gLabLinIni + (vLin - 1) * gLabLinTam
            gHasMorePages = False
            mSubExecutaBloco(mmPrintLabel)
            gPrtQuery_cur = gPrtQuery_cur + 1
         Next vCol
      Next vLin

      e.HasMorePages = Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1
   End Sub

   ''' <summary>
   ''' How many leading characters of vFrase fit in vComp points, cut back to the last space; the
   ''' whole length when everything fits.
   ''' </summary>
   Private Function mFunPegaComp(ByVal vFrase As String, ByVal vComp As Integer) As Integer
      Dim i As Integer
      Dim y As Integer
      Dim x As Integer

      If mFunMede(vFrase).Width <= vComp Then Return Len(vFrase)

      i = Int(vComp / mFunMede("_").Width)
      If i > Len(vFrase) Then i = Len(vFrase)

      For y = i To 1 Step -1
         If mFunMede(Mid(vFrase, 1, y)).Width <= vComp Then
            If InStr(Mid(vFrase, 1, y), " ") > 0 Then
               For x = y To 1 Step -1
                  If Mid(vFrase, x, 1) = " " Then Return x
               Next
            Else
               Return y
            End If
         End If
      Next
      Return i
   End Function

   ''' <summary>
   ''' Wraps vTexto to vCompr points; the lines are joined by vbNewLine.
   ''' </summary>
   Private Function mSubQuebraTexto(ByVal vTexto As String, ByVal vCompr As Single) As String
      Dim vRet As String = ""
      Dim vTexto_aux As String = vTexto & ""
      Dim vTexto_Quebra As String
      Dim i As Integer

      Do While Not vTexto_aux = ""
         If InStr(vTexto_aux, vbCrLf) > 0 Then
            vTexto_Quebra = Mid(vTexto_aux, 1, InStr(vTexto_aux, vbCrLf) - 1)
            vTexto_aux = Mid(vTexto_aux, InStr(vTexto_aux, vbCrLf) + 2)
            i = mFunPegaComp(vTexto_Quebra, vCompr)
            If i <> Len(vTexto_Quebra) And i > 0 Then
               vTexto_aux = Mid(vTexto_Quebra, i + 1) & vbCrLf & vTexto_aux
               vTexto_Quebra = Mid(vTexto_Quebra, 1, i)
            End If
         Else
            vTexto_Quebra = vTexto_aux
            vTexto_aux = ""
            i = mFunPegaComp(vTexto_Quebra, vCompr)
            If i <> Len(vTexto_Quebra) And i > 0 Then
               vTexto_aux = Mid(vTexto_Quebra, i + 1)
               vTexto_Quebra = Mid(vTexto_Quebra, 1, i)
            End If
         End If

         If Trim(vRet) = "" Then
            vRet = vTexto_Quebra
         Else
            vRet = vRet & vbNewLine & vTexto_Quebra
         End If
      Loop
      Return vRet
   End Function

   ''' <summary>
   ''' Setup-time functions: SCALEMODE, ORIENTATION (2 = landscape) and ClipboardClear.
   ''' </summary>
   Private Sub mFunTrataFuncao_INI(ByVal mFuncao As String)
      Dim mParametro As String

      If InStr(mFuncao, "(") = 0 Or Mid(Trim(mFuncao), 1, 1) = Chr(34) Then Exit Sub

      mParametro = Trim(Mid(mFuncao, InStr(mFuncao, "(") + 1))
      mParametro = Mid(mParametro, 1, Len(mParametro) - 1)

      Select Case UCase(Trim(Mid(mFuncao, 1, InStr(mFuncao, "(") - 1)))
         Case "SCALEMODE"
            gScaleMode = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))
         Case "ORIENTATION"
            gOrient = Val(mFunTrataFuncao(mFunPegaParametro(mParametro)))
         Case UCase("ClipboardClear")
            Clipboard.Clear()
      End Select
   End Sub
End Module
