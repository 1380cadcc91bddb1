' Renders a line-based report script into a PDF with PDFsharp. The script comes from a text file
' (gSubImprimeConf_PDF) or from SyslistConf rows (gSubImprimeConfDB_PDF). Each entry point runs a
' setup pass for parameters, declarations, filters, orientation and scale, saves the declared
' variables, then calls a page function in a loop. Each page function adds one A4 page and
' dispatches # directives until a drawing call sets gHasMorePages_PDF; returning True makes the
' loop add the next page. Drawing lines are evaluated by the recursive interpreter
' mFunTrataFuncao. Script lines come from the open file when gNumFil is nonzero, otherwise from
' mQueryCmd at mQueryCmd_cur.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


''' <summary>
''' All state lives in module-level fields shared by every routine below, and the two entry points
''' reset margins, header, footer and variables before each run.
''' </summary>
Module ModImprime_PDF


   '********************************************
   '* Alterações no layout de configuração

   '#GRID
   'Função PrintGrid parametro com o nome do Arquivo

   'Exemplo:

   'Arquivo Principal:
   '**********************

   '#ParAmetro
   '1000

   '#RecordSet 
   '	Select * from sysmag

   '#GRID FornecItens.conf

   'Arquivo FornecItens.conf
   '********************************
   '	{
   '		#Print 2,	"ItemNro:" + Str(syssem.ItemNro)	,L
   '		#Print 80,	"Descriçao     :" + syssem.NomItem 	,A
   '		#Print 120,	"Un"												,L
   '		#Print 140,	syssem.NomItem										,L
   '		}
   '********************************



   '#Parametro
   '1000

   '*** PrintHedear() -> Imprime o HEADER 
   '*** PrintFooter() -> Imprime o FOOTER

   Private gCen2Pix_PDF As Single
   ''' <summary>
   ''' Set by NEWPAGE or by a PrintGrid row that would cross the bottom limit. The interpreters
   ''' check it after each evaluated line and unwind with False, and the page function returns it so
   ''' the page loop adds another page. Each page function clears it on entry.
   ''' </summary>
   Private gHasMorePages_PDF As Boolean
   ''' <summary>
   ''' Position of the last text drawn, in points. CURRENTX and CURRENTY return it divided by
   ''' gCen2Pix_PDF, so scripts read it back in centimetres; LINE, NEWPAGE and grid outlines also
   ''' move Y.
   ''' </summary>
   Private gsPos_PDF As XRect
   Private gsBrush_PDF As XBrush = XBrushes.Black
   ''' <summary>
   ''' Opaque black pen one point wide, used by LINE, BOX and the grid outlines.
   ''' </summary>
   Private gsLinePen_PDF As XPen = New XPen(XColor.FromArgb(255, 0, 0, 0), 1)
   ''' <summary>
   ''' Combined bold, italic and underline style, starting as Regular and rebuilt from the three
   ''' flags whenever FONTBOLD, FONTITALIC or FONTUNDERLINE runs.
   ''' </summary>
   Private gsFontStyle_PDF As XFontStyle

   ''' <summary>
   ''' Set by SCALEMODE during the setup pass.
   ''' </summary>
   Private gScaleMode As Integer = 3
   Private gsFont_name As String = "Arial"
   Private gsFont_size As Single = 8
   Private gsFont_bold As Boolean = False
   Private gsFont_italic As Boolean = False
   Private gsFont_underline As Boolean = False
   ''' <summary>
   ''' 1 gives portrait pages and 2 landscape; any other value leaves the A4 page at its PdfPage
   ''' default. Set by ORIENTATION in the setup pass and applied to every page added.
   ''' </summary>
   Private gOrient As Integer
   Private gOrientOld As Integer
   ''' <summary>
   ''' Margins are stored in points, because DEFINEMARGEM multiplies its centimetre arguments by
   ''' gCen2Pix_PDF, and they are added to centimetre coordinates after conversion.
   ''' </summary>
   Private gMargSup As Single
   Private gMargInf As Single
   Private gMargEsq As Single
   Private gMargDir As Single
   ''' <summary>
   ''' Page counter shown in the status form and returned by PAGE; starts at 1 and grows by one at
   ''' each page break.
   ''' </summary>
   Private gPag As Integer

   'Header e Footer
   Private mmPrintHeader() As String
   ''' <summary>
   ''' Like the other string arrays here, these are kept one slot larger than their entries, so
   ''' UBound equals the entry count and loops run from 0 to UBound - 1.
   ''' </summary>
   Private mmPrintFooter() As String
   ''' <summary>
   ''' gnTamHeader keeps the header height in centimetres and is converted where used, while
   ''' gnTamFooter is stored already in points and is subtracted directly from the page height in
   ''' the grid overflow test.
   ''' </summary>
   Private gnTamHeader As Single
   Private gnTamFooter As Single

   'Print
   Private mmPrintLinha() As String
   ''' <summary>
   ''' Names the interpreter that a page break interrupted: mSubInterpImpressao,
   ''' mSubInterpImpressaoGrid or mSubInterpImpressaoWhile. The next page function reads it to
   ''' resume that block after drawing the header, using the block lines buffered in mmPrintLinha.
   ''' </summary>
   Private mmPrintLinha_Acao As String = ""
   Private msLinComando_Acao As String = ""

   'PrintGrid
   Private gGridColIni As Single
   ''' <summary>
   ''' Grid geometry in points: left edge of the first column, column width (also the right end of
   ''' the horizontal rules), column count, first row top, row height, rows per column before
   ''' wrapping, outline flag (1 draws rules) and the separator X positions.
   ''' </summary>
   Private gGridColTam As Single
   Private gGridQtdCol As Integer
   Private gGridLinIni As Single
   Private gGridLinTam As Single
   Private gGridQtdLin As Integer
   Private gGridOutline As Integer
   Private gGridPosCol() As Single

   'Variaveis para contolar as linhas e colunas
   Private gGridCol As Integer
   ''' <summary>
   ''' Current cell. gGridRow counts rows in the current column starting at 1, and gGridCol moves
   ''' right after gGridQtdLin rows. gLinOld is the row where the last finished record began, used
   ''' as the top of the vertical separators.
   ''' </summary>
   Private gGridRow As Integer
   Private gLinOld As Single

   ''' <summary>
   ''' Script file path, reopened by mSubPrintConf_ini for the rendering pass.
   ''' </summary>
   Private gsArqConf As String

   ''' <summary>
   ''' Image loaded by LOADPICTURE and drawn by PRINTPICTURE. gFlaLoadPic gates the drawing so
   ''' nothing is drawn before a file has been found and loaded.
   ''' </summary>
   Private gsPicture As New PictureBox
   Private gFlaLoadPic As Boolean = False


   '********************************************
   '* Alterações no layout de configuração

   '#GRID
   'Função PrintGrid parametro com o nome do Arquivo

   'Exemplo:

   'Arquivo Principal:
   '**********************

   '#ParAmetro
   '1000

   '#RecordSet 
   '	Select * from sysmag

   '#GRID FornecItens.conf

   'Arquivo FornecItens.conf
   '********************************
   '	{
   '		#Print 2,	"ItemNro:" + Str(syssem.ItemNro)	,L
   '		#Print 80,	"Descriçao     :" + syssem.NomItem 	,A
   '		#Print 120,	"Un"												,L
   '		#Print 140,	syssem.NomItem										,L
   '		}
   '********************************


   '#Parametro
   '1000
   Public Sub gSubImprimeConf_PDF(ByVal vDbSys As SqlClient.SqlConnection, _
                                vArqConf As String, _
                                vParametro As String, _
                                vNomObj As String, _
                                vNomArq As String)

      ' Entry point for a script stored in a file; vNomArq is the PDF path saved at the end. The
      ' file is read three times: once to detect #FILTRO, once for setup directives up to #FILTRO,
      ' and again from the top for rendering.
      Dim i As Integer
      Dim mComando As String
      Dim flatemDoc As Boolean
      Dim mNomArq As String
      Dim mFlaRecordSet As Boolean
      Dim mFlaFiltro As Boolean

      'Verifica se o arquivo de configuração de impressão é valido
      If Dir(vArqConf) = "" Then
         ' Dir returns an empty string when no file matches, so a missing script stops the run
         ' before any document is created.
         MsgBox("Arquivo de configuracao de impressão invalido [" & vArqConf & "]")
         Exit Sub
      End If

      'Variaveis de controle da impressão
      gFlaLoadPic = False

      ' gVariavel is emptied here so the setup pass declares the variables from scratch.
      gUltPar = 0
      ReDim gVariavel(0)

      ReDim mmPrintFooter(0)
      ReDim mmPrintHeader(0)

      gMargSup = 0
      gMargEsq = 0
      gMargInf = 0
      gMargDir = 0

      mComando = vParametro

      '****************************************
      '* Inicialização das Variaveis de Controle
      gPag = 1

      'Mostra o Formulario de Status
      frmGENStatus.mnCancel = False
      ' The page and grid loops poll mnCancel, so clearing it here keeps an earlier cancellation
      ' from stopping this run.
      frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
      frmGENStatus.Refresh()

      'Verifica cancelamento
      Application.DoEvents()

      gsArqConf = vArqConf

      'Classe do PDF
      'Create a new PDF document
      Dim vDocumento As New PdfDocument
      NorreRen.FontesPDF.gSubIniciaFontesPDF()
      vDocumento.Info.Title = "Created with PDFsharp"

      'Verifica os status iniciais da configuraçao e verifica se existe uma chamda para o recordset
      Dim flaOrienta_inicial As Boolean
      Dim flaResolu_inicial As Boolean
      Dim flaFiltro As Boolean

      flaOrienta_inicial = False
      flaResolu_inicial = False
      flaFiltro = False

      'Verifica se existe o comando Filtro
      gNumFil = FreeFile()
      ' #FILTRO is searched for first, because the setup pass runs #RECORDSET only when a filter
      ' exists and must know this before it reaches them.
      FileOpen(gNumFil, gsArqConf, OpenMode.Input)
      Do While Not EOF(gNumFil)
         mComando = UCase(LineInput(gNumFil))
         If Trim(UCase(mComando)) = "#FILTRO" Then
            flaFiltro = True
         End If
      Loop

      'Verifica o comando filtro
      FileClose(gNumFil)
      ' Second pass: only the first SCALEMODE line and the first ORIENTATION line count, and every
      ' line is upper-cased before matching. Reaching #FILTRO ends the pass, and a False result
      ' from mSubInterpFiltro aborts the report.
      gNumFil = FreeFile()
      FileOpen(gNumFil, gsArqConf, OpenMode.Input)
      Do While Not EOF(gNumFil)
         mComando = UCase(LineInput(gNumFil))


         ' InStr is used, so any line containing the word matches; "ScaleMode(3)" becomes
         ' "SCALEMODE(3)" and sets gScaleMode to 3.
         If InStr(mComando, "SCALEMODE") > 0 And Not flaResolu_inicial Then
            'Resolução
            mFunTrataFuncao_INI(mComando, vDocumento)
            flaResolu_inicial = True

            'Orientação
         ElseIf InStr(mComando, "ORIENTATION") > 0 And Not flaOrienta_inicial Then
            'Resolução
            mFunTrataFuncao_INI(mComando, vDocumento)
            flaOrienta_inicial = True
         ElseIf Trim(UCase(mComando)) = "#PARAMETRO" Then
            mSubInterpParametro(vParametro)
         ElseIf Trim(UCase(mComando)) = "#DECLARE" Then
            mSubInterpDeclare()
         ElseIf Trim(UCase(mComando)) = "#RECORDSET" And flaFiltro Then
            mSubInterpRecordSet()
         ElseIf Trim(UCase(mComando)) = "#FILTRO" Then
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

      'Verifica se existe variaveis declaradas
      ReDim gVariavelIni(0)
      ' Saves the declared variables in gVariavelIni so that rendering starts from these values;
      ' mSubPrintConf_ini copies them back. Both arrays keep one spare slot, so with two variables
      ' gVariavel has UBound 2 and indexes 0 and 1 are copied.
      For i = 0 To UBound(gVariavel) - 1
         ReDim Preserve gVariavelIni(i + 1)
         gVariavelIni(i).Nome = gVariavel(i).Nome
         gVariavelIni(i).Tipo = gVariavel(i).Tipo
         gVariavelIni(i).Valor = gVariavel(i).Valor
      Next i

      Cursor.Current = Cursors.WaitCursor

      mNomArq = vNomArq

      ' The ini step reopens the script from its first line. Each mSubPrintConf call renders one
      ' page and returns True when a page break asks for another. The end step closes the file
      ' before Save writes the PDF.
      mSubPrintConf_ini()
      Do While mSubPrintConf(vDocumento)
      Loop

      'Salva o documento
      mSubPrintConf_end()
      vDocumento.Save(mNomArq)

      Cursor.Current = Cursors.Default
   End Sub


   '#Parametro
   '1000
   Public Sub gSubImprimeConfDB_PDF(ByVal vDbSys As SqlClient.SqlConnection, vCodRel As Integer, _
                                vParametro As String)
      ' Entry point for a script stored in SyslistConf rows whose SeqLis is vCodRel, loaded in
      ' SeqReg order into mQueryCmd. Setting gNumFil to 0 makes every shared reader use mQueryCmd
      ' and mQueryCmd_cur instead of a file. The output path comes from a save dialog.
      Dim i As Integer
      Dim mComando As String
      Dim flatemDoc As Boolean
      Dim mNomArq As String
      Dim mFlaRecordSet As Boolean
      Dim mFlaFiltro As Boolean

      'Variaveis de controle da impressão
      gFlaLoadPic = False

      gUltPar = 0
      ReDim gVariavel(0)

      ReDim mmPrintFooter(0)
      ReDim mmPrintHeader(0)

      gMargSup = 0
      gMargEsq = 0
      gMargInf = 0
      gMargDir = 0

      mComando = vParametro
      gPag = 1
      gNumFil = 0

      '***********************************
      'Define a Query de configuração de impressão
      Dim vCmd As String
      ' Str puts a leading space before a non-negative number, which the SQL text tolerates.
      vCmd = "SELECT Texto FROM SyslistConf WHERE SeqLis = " & Str(vCodRel) & " ORDER BY SeqReg "
      Dim RecConf As SqlClient.SqlDataReader = Nothing
      ' The reader is loaded fully into a DataTable and closed, so the later passes can index rows
      ' freely.
      If gSubOpenDynaset(gdbsys, vCmd, RecConf, 0) Then
         mQueryCmd = New DataTable
         mQueryCmd.Load(RecConf)
         mQueryCmd_cur = 0
         RecConf.Close()
      Else
         MsgBox("Erro" & gsErro)
         Exit Sub
      End If

      'Verifica os status iniciais da configuraçao e verifica se existe uma chamda para o recordset
      Dim flaOrienta_inicial As Boolean
      Dim flaResolu_inicial As Boolean
      Dim flaFiltro As Boolean

      'Verifica se existe o comando Filtro
      flaFiltro = False
      ' Same #FILTRO pre-scan as the file path, run over the loaded rows.
      For i = 0 To mQueryCmd.Rows.Count - 1
         mComando = UCase(mQueryCmd.Rows(i).Item("Texto"))
         If Trim(UCase(mComando)) = "#FILTRO" Then
            flaFiltro = True
         End If
      Next i


      'Faz todos os Declares
      For i = 0 To mQueryCmd.Rows.Count - 1
         ' Before each interpreter is called, mQueryCmd_cur is pointed at the row after the
         ' directive, where its arguments are. The cursor is not reset afterwards, so rendering
         ' starts where the last interpreter left it, or at row 0 when no directive was found.
         mComando = UCase(mQueryCmd.Rows(i).Item("Texto"))
         If Trim(UCase(mComando)) = "#PARAMETRO" Then
            mQueryCmd_cur = i + 1
            mSubInterpParametro(vParametro)
         ElseIf Trim(UCase(mComando)) = "#DECLARE" Then
            mQueryCmd_cur = i + 1
            mSubInterpDeclare()
         ElseIf Trim(UCase(mComando)) = "#RECORDSET" And flaFiltro Then
            mQueryCmd_cur = i + 1
            mSubInterpRecordSet()
         ElseIf Trim(UCase(mComando)) = "#FILTRO" Then
            mQueryCmd_cur = i + 1
            If Not mSubInterpFiltro() Then
               FileClose(gNumFil)
               Cursor.Current = Cursors.Default
               Exit Sub
            End If
            Exit For
         End If
      Next i

      'Classe do PDF
      Dim vSavDialog As New SaveFileDialog
      Dim vDocumento As New PdfDocument
      NorreRen.FontesPDF.gSubIniciaFontesPDF()
      Dim mNomDest As String
      Dim flaOrienta As Boolean
      Dim flaResolu As Boolean

      'Create a new PDF document
      vDocumento.Info.Title = "Created with PDFsharp"

      flaOrienta = False
      flaResolu = False

      'Captura o nome do arquivo onde será impresso

      vSavDialog.Filter = "PDF File|*.PDF"
      ' Cancelling the dialog returns before the status form is shown or any page is added.
      If Not (vSavDialog.ShowDialog() = DialogResult.OK) Then
         Exit Sub
      End If
      mNomDest = vSavDialog.FileName

      'Mostra o Formulario de Status
      frmGENStatus.mnCancel = False
      frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
      frmGENStatus.Show()
      frmGENStatus.Focus()

      'Verifica cancelamento
      Application.DoEvents()

      ' Unlike the file path, this orientation and scale scan covers every row, including those
      ' after #FILTRO.
      For i = 0 To mQueryCmd.Rows.Count - 1

         mComando = UCase(mQueryCmd.Rows(i).Item("Texto"))

         If InStr(mComando, "SCALEMODE") > 0 And Not flaResolu Then
            'Resolução
            mFunTrataFuncao_INI(mComando, vDocumento)
            flaResolu = True

            'Orientação
         ElseIf InStr(mComando, "ORIENTATION") > 0 And Not flaOrienta Then
            'Resolução
            mFunTrataFuncao_INI(mComando, vDocumento)
            flaOrienta = True
         End If
      Next i

      'Verifica se existe variaveis declaradas
      ReDim gVariavelIni(0)
      For i = 0 To UBound(gVariavel) - 1
         ReDim Preserve gVariavelIni(i + 1)
         gVariavelIni(i).Nome = gVariavel(i).Nome
         gVariavelIni(i).Tipo = gVariavel(i).Tipo
         gVariavelIni(i).Valor = gVariavel(i).Valor
      Next i

      Cursor.Current = Cursors.WaitCursor

      ' Starts with no buffered block, so the first page does not try to resume one.
      ReDim mmPrintLinha(0)

      ' Same page loop as the file path. The end step disposes mQueryCmd and hides the status form
      ' before Save writes the file.
      mSubPrintDB_ini()
      Do While mSubPrintDB(vDocumento)
      Loop

      'Salva o documento
      mSubPrintDB_end()
      vDocumento.Save(mNomDest)
      'Termina a impressão

      frmGENStatus.Hide()

   End Sub

   ''' <summary>
   ''' Restores gVariavel from the copy taken after the setup pass and clears any pending resume
   ''' action.
   ''' </summary>
   Private Sub mSubPrintDB_ini()
      Dim i As Integer
      'Guarda as definição das variaveis
      ReDim gVariavel(0)
      For i = 0 To UBound(gVariavelIni) - 1
         ReDim Preserve gVariavel(i + 1)
         gVariavel(i).Nome = gVariavelIni(i).Nome
         gVariavel(i).Tipo = gVariavelIni(i).Tipo
         gVariavel(i).Valor = gVariavelIni(i).Valor
      Next i

      mmPrintLinha_Acao = ""

   End Sub

   ''' <summary>
   ''' Renders one page: adds an A4 page, resumes an interrupted block if one is recorded, then
   ''' dispatches # directives from mQueryCmd until the rows run out or an interpreter reports a
   ''' page break. Returns True only when another page is needed; cancellation and directive
   ''' failures return False.
   ''' </summary>
   Private Function mSubPrintDB(ByVal vDocumento As PdfDocument) As Boolean
      gHasMorePages_PDF = False

      Dim vPage As PdfPage = vDocumento.AddPage()
      vPage.Size = PageSize.A4

      If gOrient = 1 Then
         vPage.Orientation = PageOrientation.Portrait
      ElseIf gOrient = 2 Then
         vPage.Orientation = PageOrientation.Landscape
      End If

      Dim vGraf As XGraphics
      vGraf = XGraphics.FromPdfPage(vPage)

      ' Points per centimetre, taken from the page itself. An A4 page is about 595 points over 21
      ' cm, so the factor is about 28.35 and a script coordinate of 2 (cm) becomes about 56.7
      ' points.
      gCen2Pix_PDF = CSng(vPage.Width.Value / vPage.Width.Centimeter)
      vGraf.ScaleTransform(1)

      'Se o flaprint = 1 então a funçao PrintGrid foi executada anteriormente
      If UBound(mmPrintLinha) > 0 And mmPrintLinha_Acao = "mSubInterpImpressaoGrid" Then
         'Imprimi o Header
         mSubPrintHeader(vGraf)

         'Faz uma quebra de pagina
         gGridLinIni = (gnTamHeader * gCen2Pix_PDF)
         ' Resuming a grid or while block: the header is drawn again, rows restart below it at
         ' gnTamHeader centimetres, and the interpreter gets vContinue True so it reuses the
         ' buffered lines and its saved line index instead of reading new script lines.
         gGridRow = 1
         If Not mSubInterpImpressaoGrid(vGraf, True) Then
            mSubPrintDB = gHasMorePages_PDF
            Exit Function
         End If

      ElseIf UBound(mmPrintLinha) > 0 And mmPrintLinha_Acao = "mSubInterpImpressaoWhile" Then
         'Imprimi o Header
         mSubPrintHeader(vGraf)

         'Faz uma quebra de pagina
         gGridLinIni = (gnTamHeader * gCen2Pix_PDF)
         gGridRow = 1
         If Not mSubInterpImpressaoWhile(vGraf, True) Then
            mSubPrintDB = gHasMorePages_PDF
            Exit Function
         End If

      ElseIf mmPrintLinha_Acao = "mSubInterpImpressao" Then
         'Imprimi o Header
         mSubPrintHeader(vGraf)

         'Faz uma quebra de pagina
         gGridLinIni = (gnTamHeader * gCen2Pix_PDF)

         ' A plain #PRINT block is resumed by reading on from the current script position, so
         ' nothing needs to be buffered for it.
         If Not mSubInterpImpressao(vGraf) Then
            mSubPrintDB = gHasMorePages_PDF
            Exit Function
         End If
      End If

      ' The resume state is cleared once the resumed block has finished, so a later page does not
      ' repeat it.
      ReDim mmPrintLinha(0)

      mmPrintLinha_Acao = ""


      Dim upd_Conf As String
      'Imprime o arquivo de configuração

      Do While mQueryCmd_cur <= mQueryCmd.Rows.Count - 1
         'Verifica cancelamento
         If frmGENStatus.mnCancel Then
            Cursor.Current = Cursors.Default
            Exit Function
         End If

         ' The cursor is advanced before dispatch, so each interpreter starts reading at the row
         ' after its directive; rows that match no directive are skipped.
         upd_Conf = CStr(mQueryCmd.Rows(mQueryCmd_cur).Item("Texto"))
         mQueryCmd_cur = mQueryCmd_cur + 1

         If (Trim(UCase(upd_Conf))) = "#EXECUTESQL" Then
            'EXECUTESQL <Expressao para ser executada no banco de dados ou no objeto, etc>
            If Not mSubInterpExecuteSQL() Then
               frmGENStatus.Hide()
               Cursor.Current = Cursors.Default
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#RECORDSET" Then
            '#RECORDSET <Nome do Objeto de Recordset> <Comando SQL>
            If Not mSubInterpRecordSet() Then
               frmGENStatus.Hide()
               Cursor.Current = Cursors.Default
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINT" Then
            '#PRINT <Coluna>, <Texto> [, <Formato>]
            'Print 1,"Aqui vai uma frase",R
            'Print 1,"Aqui vai uma frase",C
            'Print 1,"Aqui vai uma frase",L
            If Not mSubInterpImpressao(vGraf) Then
               mSubPrintDB = gHasMorePages_PDF
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTGRID" Then
            '#PRINTGRID (<Coluna>, <Tamanho>, <Alinhamento>)
            If Not mSubInterpImpressaoGrid(vGraf) Then
               mSubPrintDB = gHasMorePages_PDF
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTLABEL" Then
            ' #PRINTLABEL is handled by ModImprime_PRT and takes no graphics object.
            ModImprime_PRT.mSubInterpImpressaoLabel()
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTWHILE" Then
            If Not mSubInterpImpressaoWhile(vGraf) Then
               mSubPrintDB = gHasMorePages_PDF
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTHEADER" Then
            ' Header lines are drawn on this page at once and also stored for replay after later
            ' breaks; footer lines are only stored.
            mSubInterpImpressaoHeader(vGraf)
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTFOOTER" Then
            mSubInterpImpressaoFooter()
         End If
      Loop

      mSubPrintDB = False
   End Function

   ''' <summary>
   ''' Runs after the page loop; it releases the script rows and resets the cursor for the next
   ''' report.
   ''' </summary>
   Private Sub mSubPrintDB_end()
      mQueryCmd.Dispose()
      mQueryCmd_cur = 0

      'Termina a impressão
      frmGENStatus.Hide()
   End Sub


   ''' <summary>
   ''' Restores the saved variables and reopens the script file from its first line. The handle
   ''' stays open across pages until mSubPrintConf_end closes it.
   ''' </summary>
   Private Sub mSubPrintConf_ini()
      Dim i As Integer
      'Guarda as definição das variaveis
      ReDim gVariavel(0)
      For i = 0 To UBound(gVariavelIni) - 1
         ReDim Preserve gVariavel(i + 1)
         gVariavel(i).Nome = gVariavelIni(i).Nome
         gVariavel(i).Tipo = gVariavelIni(i).Tipo
         gVariavel(i).Valor = gVariavelIni(i).Valor
      Next i


      gNumFil = FreeFile()
      FileOpen(gNumFil, gsArqConf, OpenMode.Input)

      ReDim mmPrintLinha(0)

      mmPrintLinha_Acao = ""

   End Sub

   ''' <summary>
   ''' File-based twin of mSubPrintDB, with the same page setup and resume logic, reading directives
   ''' with LineInput until end of file. It handles #RECORDSET, #PRINT, #PRINTGRID, #PRINTWHILE,
   ''' #PRINTHEADER and #PRINTFOOTER. It closes the file itself on cancellation or a failed
   ''' #RECORDSET, and returns True only on a page break.
   ''' </summary>
   Private Function mSubPrintConf(ByVal vDocumento As PdfDocument) As Boolean
      gHasMorePages_PDF = False

      Dim vPage As PdfPage = vDocumento.AddPage()
      vPage.Size = PageSize.A4

      If gOrient = 1 Then
         vPage.Orientation = PageOrientation.Portrait
      ElseIf gOrient = 2 Then
         vPage.Orientation = PageOrientation.Landscape
      End If

      Dim vGraf As XGraphics
      vGraf = XGraphics.FromPdfPage(vPage)

      'convert centimeters to points
      gCen2Pix_PDF = CSng(vPage.Width.Value / vPage.Width.Centimeter)
      vGraf.ScaleTransform(1)
      Debug.Print("PDF: Altura:" & Trim(vPage.Height) & "largura:" & Trim(vPage.Width) & " Fator:" & Trim(gCen2Pix_PDF))

      'Se o flaprint = 1 então a funçao PrintGrid foi executada anteriormente
      If UBound(mmPrintLinha) > 0 And mmPrintLinha_Acao = "mSubInterpImpressaoGrid" Then
         'Imprimi o Header
         mSubPrintHeader(vGraf)

         'Faz uma quebra de pagina
         gGridLinIni = (gnTamHeader * gCen2Pix_PDF)
         gGridRow = 1

         If Not mSubInterpImpressaoGrid(vGraf, True) Then
            mSubPrintConf = gHasMorePages_PDF
            Exit Function
         End If
      ElseIf UBound(mmPrintLinha) > 0 And mmPrintLinha_Acao = "mSubInterpImpressaoWhile" Then
         'Imprimi o Header
         mSubPrintHeader(vGraf)

         'Faz uma quebra de pagina
         gGridLinIni = (gnTamHeader * gCen2Pix_PDF)
         gGridRow = 1

         mQueryCmd_cur = mQueryCmd_cur + 1

         If Not mSubInterpImpressaoWhile(vGraf, True) Then
            mSubPrintConf = gHasMorePages_PDF
            Exit Function
         End If
      ElseIf mmPrintLinha_Acao = "mSubInterpImpressao" Then
         'Imprimi o Header
         mSubPrintHeader(vGraf)

         'Faz uma quebra de pagina
         gGridLinIni = (gnTamHeader * gCen2Pix_PDF)

         If Not mSubInterpImpressao(vGraf) Then
            mSubPrintConf = gHasMorePages_PDF
            Exit Function
         End If
      End If

      ReDim mmPrintLinha(0)

      mmPrintLinha_Acao = ""

      'Imprime o arquivo de configuração
      Dim upd_Conf As String
      Do While Not EOF(gNumFil)
         'Verifica cancelamento
         If frmGENStatus.mnCancel Then
            FileClose(gNumFil)
            frmGENStatus.Hide()
            Cursor.Current = Cursors.Default
            Return False
         End If

         ' Directive names are compared trimmed and upper-cased, so "#print" and "  #PRINT" both
         ' match. Other lines, including the #PARAMETRO and #DECLARE blocks used by the setup
         ' pass, match nothing and are passed over.
         upd_Conf = LineInput(gNumFil)
         If Trim(UCase(upd_Conf)) = "#RECORDSET" Then
            '#RECORDSET <Nome do Objeto de Recordset> <Comando SQL>
            If Not mSubInterpRecordSet() Then
               FileClose(gNumFil)
               frmGENStatus.Hide()
               Cursor.Current = Cursors.Default
               Return False
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINT" Then
            '#PRINT <Coluna>, <Texto> [, <Formato>]
            'Print 1,"Aqui vai uma frase",R
            'Print 1,"Aqui vai uma frase",C
            'Print 1,"Aqui vai uma frase",L
            If Not mSubInterpImpressao(vGraf) Then
               mSubPrintConf = gHasMorePages_PDF
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTGRID" Then
            '#PRINTGRID (<Coluna>, <Tamanho>, <Alinhamento>)
            If Not mSubInterpImpressaoGrid(vGraf, False) Then
               mSubPrintConf = gHasMorePages_PDF
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTWHILE" Then
            If Not mSubInterpImpressaoWhile(vGraf, False) Then
               mSubPrintConf = gHasMorePages_PDF
               Exit Function
            End If
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTHEADER" Then
            mSubInterpImpressaoHeader(vGraf)
         ElseIf (Trim(UCase(upd_Conf))) = "#PRINTFOOTER" Then
            mSubInterpImpressaoFooter()
         End If
      Loop

      mSubPrintConf = False
   End Function

   ''' <summary>
   ''' Closes the script handle opened by mSubPrintConf_ini and hides the status form.
   ''' </summary>
   Private Sub mSubPrintConf_end()
      FileClose(gNumFil)

      'Termina a impressão
      frmGENStatus.Hide()
   End Sub

   'FUNÇÕES RELACIONDAS AO PDF
   Private Function mFunTrataFuncao(ByRef vGraf As XGraphics, ByVal mFuncao As String) As Object

      ' Recursive evaluator for one script expression. A leading double quote makes the rest a
      ' literal. Text without parentheses is returned as it is, or as a variable's value when it
      ' starts with @. Otherwise the name before the first ( picks a case, and each argument is
      ' taken in turn from mParametro by mFunPegaParametro and evaluated recursively. Drawing
      ' cases return Nothing; PRINTGRID returns the number of rows it used.
      Dim iVal As Integer
      Dim mParam As Object
      Dim mFuncao_wrk As Object

      'Testa se a funçao comeca com aspas. Neste caso o seu sistema retorna a propria funçao
      If Mid$(Trim(mFuncao), 1, 1) = Chr(34) Then
         ' Example: "Total:" yields Total: and a lone quote yields an empty string. The closing
         ' quote is dropped only if it is present.
         mParam = Mid$(Trim(mFuncao), 2)
         If Len(mParam) Then
            If Mid$(mParam, Len(mParam), 1) = Chr(34) Then
               'Retira a ultima aspas se existir
               mParam = Mid$(mParam, 1, Len(mParam) - 1)
            End If
         Else
            mParam = "" 'Se por acaso so existir aspas, entao retorne nada.
         End If
         mFunTrataFuncao = mParam
         Exit Function
      End If

      Dim i As Integer
      Dim mParametro As String

      ' The last character is dropped as the closing parenthesis, so Format(@Val, "#,##0") gives
      ' the name FORMAT and the argument text @Val, "#,##0". Only the name is upper-cased;
      ' argument text keeps its case.
      If InStr(mFuncao, "(") > 0 Then
         'Pega o nome da funçao
         mFuncao_wrk = UCase(Trim(Mid(mFuncao, 1, InStr(mFuncao, "(") - 1)))
         mParametro = Trim(Mid(mFuncao, InStr(mFuncao, "(") + 1))
         mParametro = Mid(mParametro, 1, Len(mParametro) - 1)
      Else
         mParametro = ""
         mFuncao_wrk = Trim(mFuncao)
         ' mSubRetornaValorVariavel looks the name up without the @ and writes the value back into
         ' mFuncao_wrk, which is then returned.
         If Mid(mFuncao_wrk, 1, 1) = "@" Then
            mSubRetornaValorVariavel(Mid(mFuncao_wrk, 2), mFuncao_wrk, iVal)
         End If
         'Gravacao de Variavel
         mFunTrataFuncao = mFuncao_wrk

         Exit Function
      End If

      Select Case mFuncao_wrk
         ' SETPRINT and SETPRINTOLD are accepted and do nothing in the PDF output; names that
         ' match no case also fall through and return Nothing.
         Case "SETPRINT"
         Case "SETPRINTOLD"
         Case "PRINT"
            'Print pos X, pos Y, Response.Write pos X, pos Y,  "aaa"

            Dim mArgument As String
            Dim mPar As Long
            Dim pos_w As Single
            Dim pos_x As Single
            Dim pos_y As Single
            Dim mFrase As String
            Dim iConta As Integer
            Dim oHeight As Single
            Dim aspas As Boolean

            ' PRINT(top, left, width, alignment, text): top and left are centimetres with the
            ' margins added, and width is in centimetres. The text is wrapped to the width by
            ' mSubQuebraTexto, trailing spaces are trimmed, and each wrapped line is drawn below
            ' the previous one.
            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_w = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF
            Dim vAlinha As String
            Dim vFrase As String

            vAlinha = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            vFrase = mSubQuebraTexto(vGraf, mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)), pos_w)
            vFrase = RTrim(vFrase)
            mFrase = vFrase
            iConta = 0

            Dim msFrase As String
            msFrase = mFrase

            Dim pFont As New PdfSharp.Drawing.XFont(gsFont_name, gsFont_size, gsFontStyle_PDF)

            Dim llsize As New XSize
            llsize = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

            Do While msFrase <> ""

               If InStr(msFrase, vbCrLf) > 0 Then
                  mFrase = Mid(msFrase, 1, InStr(msFrase, vbCrLf) - 1)
                  msFrase = Mid(msFrase, InStr(msFrase, vbCrLf) + 2)

               Else
                  mFrase = msFrase
                  msFrase = ""
               End If

               ' Line n, counted from 0, sits at top + n × the height of "A", moved down a further
               ' 0.8 of that height, so every line of a wrapped paragraph is one measured text
               ' height below the one before.
               gsPos_PDF.Y = pos_y + (iConta * llsize.Height)
               gsPos_PDF.Y = gsPos_PDF.Y + llsize.Height * 0.8

               If vAlinha = "L" Then

                  gsPos_PDF.X = pos_x

                  Dim fSize As New XSize
                  fSize = vGraf.MeasureString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

                  If fSize.Width > pos_w Then
                     vGraf.DrawString(Mid(mFrase, 1, mFunPegaComp(vGraf, mFrase, pos_w)), New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
                  Else
                     vGraf.DrawString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
                  End If

               ElseIf vAlinha = "R" Then

                  Dim fSize As New XSize
                  fSize = vGraf.MeasureString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

                  gsPos_PDF.X = pos_x + (pos_w - fSize.Width)

                  vGraf.DrawString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)

               Else

                  Dim fSize As New XSize
                  fSize = vGraf.MeasureString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))
                  gsPos_PDF.X = pos_x + (pos_w - fSize.Width) / 2

                  vGraf.DrawString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)

               End If
               iConta = iConta + 1
            Loop


         ' PRINTB takes the same arguments as PRINT but keeps trailing spaces, which changes where
         ' R and centred lines land because the spaces are measured.
         Case "PRINTB"

            'Eh identico ao Print soh que nao retira os espacos do final do texto

            Dim mArgument As String
            Dim mPar As Long
            Dim pos_w As Single
            Dim pos_x As Single
            Dim pos_y As Single
            Dim mFrase As String
            Dim iConta As Integer
            Dim oHeight As Single
            Dim aspas As Boolean

            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_w = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF
            Dim vAlinha As String
            Dim vFrase As String

            vAlinha = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))

            vFrase = mSubQuebraTexto(vGraf, mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)), pos_w)

            mFrase = vFrase
            iConta = 0

            Dim msFrase As String
            msFrase = mFrase

            Dim llsize As New XSize
            llsize = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))
            Do While msFrase <> ""

               If InStr(msFrase, vbCrLf) > 0 Then
                  mFrase = Mid(msFrase, 1, InStr(msFrase, vbCrLf) - 1)
                  msFrase = Mid(msFrase, InStr(msFrase, vbCrLf) + 2)

               Else
                  mFrase = msFrase
                  msFrase = ""
               End If

               gsPos_PDF.Y = pos_y + (iConta * llsize.Height)
               gsPos_PDF.Y = gsPos_PDF.Y + llsize.Height * 0.8

               If vAlinha = "L" Then

                  gsPos_PDF.X = pos_x

                  Dim fSize As New XSize
                  fSize = vGraf.MeasureString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

                  If fSize.Width > pos_w Then
                     vGraf.DrawString(Mid(mFrase, 1, mFunPegaComp(vGraf, mFrase, pos_w)), New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
                  Else
                     vGraf.DrawString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
                  End If

               ElseIf vAlinha = "R" Then

                  Dim fSize As New XSize
                  fSize = vGraf.MeasureString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

                  gsPos_PDF.X = pos_x + (pos_w - fSize.Width)

                  vGraf.DrawString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)

               Else

                  Dim fSize As New XSize
                  fSize = vGraf.MeasureString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))
                  gsPos_PDF.X = pos_x + (pos_w - fSize.Width) / 2

                  vGraf.DrawString(mFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)

               End If

               iConta = iConta + 1
            Loop

         ' PRINTC(top, left, width in characters, alignment, text): the width counts widths of
         ' "A". The text is cut to what fits, CR becomes a space and LF is removed, so it always
         ' draws one line. R and centring use the width of the whole text to place the cut line.
         Case "PRINTC"
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Integer
            Dim pos_i As Integer
            Dim txt As String
            Dim linha_w As String
            Dim vParam As String
            Dim iConta As Integer

            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_w = CInt(Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))))
            vParam = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            txt = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            pos_i = mFunPegaComp(vGraf, txt, CInt(pos_w * vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF)).Width))
            linha_w = Mid(txt, 1, pos_i)
            linha_w = gFunStrSubstitui(linha_w, Chr(13), " ")
            linha_w = gFunStrSubstitui(linha_w, Chr(10), "")

            Dim llsize As New XSize
            llsize = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

            gsPos_PDF.Y = pos_y + (iConta * llsize.Height)
            gsPos_PDF.Y = gsPos_PDF.Y + llsize.Height * 0.8

            If vParam = "L" Then
               gsPos_PDF.X = pos_x
               vGraf.DrawString(linha_w, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
            ElseIf vParam = "R" Then

               Dim fSize As New XSize
               fSize = vGraf.MeasureString(txt, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

               gsPos_PDF.X = pos_x + (pos_w * llsize.Width) - fSize.Width
               vGraf.DrawString(linha_w, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)

            Else
               Dim fSize As New XSize
               fSize = vGraf.MeasureString(txt, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

               gsPos_PDF.X = pos_x + ((pos_w * llsize.Width) - fSize.Width) / 2
               vGraf.DrawString(linha_w, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)

            End If


         ' ADDVALOR(@var, a, b) stores Val(a) + Val(b) through mFunStr. The first argument is not
         ' evaluated, only stripped of its first character, so ADDVALOR(@Tot, @Tot, 10) with Tot 5
         ' stores 15 in Tot.
         Case "ADDVALOR"

            Dim atributo As String
            Dim valor As Object
            Dim valor1 As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            valor = mFunStr(valor)
            valor1 = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            valor1 = mFunStr(valor1)

            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), mFunStr(Val(valor) + Val(valor1)))

         ' ADDVALORSTR joins the two evaluated arguments with +, which concatenates two strings
         ' but adds two numbers.
         Case "ADDVALORSTR"

            Dim atributo As String
            Dim valor As Object
            Dim valor1 As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            valor1 = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))

            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), valor + valor1)

         ' SUBVALOR stores a − b as text made by Str, which puts a leading space before a
         ' non-negative result, so 10 minus 3 is stored as " 7".
         Case "SUBVALOR"

            Dim atributo As String
            Dim valor As Object
            Dim valor1 As Object

            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            valor1 = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))

            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), Str(Val(Str(valor)) - Val(Str(valor1))))

         ' DEFINEMARGEM(top, left, bottom, right) in centimetres, stored in points with the
         ' current page's factor; every later coordinate is shifted by these margins.
         Case "DEFINEMARGEM"
            gMargSup = CSng(Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF)
            gMargEsq = CSng(Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF)
            gMargInf = CSng(Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF)
            gMargDir = CSng(Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF)

         ' SETVALOR keeps a Date result as a Date; any other value goes through mFunStr before it
         ' is stored in the variable named after the @.
         Case "SETVALOR"

            Dim atributo As String
            Dim valor As Object
            atributo = mFunPegaParametro(mParametro)
            valor = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))

            If Not Information.VarType(valor) = VariantType.Date Then
               valor = mFunStr(valor)
            End If
            mSubArmazenaValorVariavel(Trim(Mid(atributo, 2)), valor)

         ' NEWPAGE draws the stored footer, raises the page-break flag and resets Y. The calling
         ' interpreter sees the flag and returns, and the page loop starts the next page, which
         ' draws the header.
         Case "NEWPAGE"
            mSubPrintFooter(vGraf)
            gHasMorePages_PDF = True
            gPag += 1
            gsPos_PDF.Y = 0

            'Atualiza o formulario de Status
            If Not frmGENStatus.mnCancel Then
               frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
               frmGENStatus.Refresh()
               Application.DoEvents()
            End If

         ' LOADPICTURE(name): a name without a backslash is looked up in the application
         ' directory, and a name with one is used as given. The image is loaded only if Dir finds
         ' the file.
         Case "LOADPICTURE"
            gsPicture = New PictureBox
            Dim pPath As String
            pPath = My.Application.Info.DirectoryPath

            Dim pName As String
            pName = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))

            If InStr(pName, "\") = 0 Then
               'So o nome do bitmap
               If Dir(pPath & "\" & pName) <> "" Then
                  gsPicture.Load(pPath & "\" & pName)
                  gFlaLoadPic = True

               End If
            Else
               'nome do bitmap com o path
               If Dir(pName) <> "" Then
                  gsPicture.Load(pName)
                  gFlaLoadPic = True
               End If
            End If

         Case "PRINTPICTURE"
            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Single
            Dim pos_h As Single
            ' PRINTPICTURE(left, top, maxWidth, maxHeight), with left before top, unlike PRINT. A
            ' zero limit leaves that side unconstrained, and the width limit is applied after the
            ' height limit, so it has the last word.
            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            pos_w = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF
            pos_h = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF
            gsPicture.SizeMode = PictureBoxSizeMode.AutoSize

            Dim oy As Single
            Dim ox As Single
            oy = gsPicture.Height
            ox = gsPicture.Width

            Dim gsPicDraw_PDF As Rectangle

            ' Example: a 200×100 image with maxWidth 100 and maxHeight 0 is drawn 100×50; with
            ' maxHeight 40 and maxWidth 0 it is drawn 80×40. Rectangle fields are integers, so the
            ' sizes are rounded.
            If pos_h <> 0 Then
               If oy > pos_h Then
                  gsPicDraw_PDF.Height = pos_h
                  gsPicDraw_PDF.Width = (ox * pos_h) / oy
               Else
                  gsPicDraw_PDF.Height = gsPicture.Height
                  gsPicDraw_PDF.Width = gsPicture.Width
               End If
            End If

            If pos_w <> 0 Then
               If ox > pos_w Then
                  gsPicDraw_PDF.Width = pos_w
                  gsPicDraw_PDF.Height = (oy * pos_w) / ox
               Else
                  gsPicDraw_PDF.Width = gsPicture.Width
                  gsPicDraw_PDF.Height = gsPicture.Height
               End If
            End If

            gsPicDraw_PDF.X = pos_x
            gsPicDraw_PDF.Y = pos_y

            If gFlaLoadPic Then
               vGraf.DrawImage(gsPicture.Image, gsPicDraw_PDF)
            End If

         ' PRINTGRID(x, width, alignment, text) prints inside the current grid cell, with x an
         ' offset in centimetres from the cell's left edge. Each wrapped line takes one grid row
         ' from gGridRow down. The row count returned lets the grid loop move past the tallest
         ' cell of the record.
         Case "PRINTGRID"

            Dim mParam_mem As String
            ' The raw argument text is copied before mFunPegaParametro consumes mParametro; the
            ' copy is used to rebuild this call if the text overflows the page.
            mParam_mem = mParametro
            'Guarda o comando que vai ser executado pos cada linha quando o espaço de
            'uma pagina for excedido
            msLinComando_Acao = ""

            'muda o ponto de origem, sem isso a impressao sai sobrepostas
            Dim pos_x As Single
            Dim pos_w As Single
            Dim pos_col As Single
            Dim vAlinha As String
            Dim vFrase As String
            Dim mFrase As String
            Dim sLinha As String

            pos_x = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF
            pos_w = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) * gCen2Pix_PDF
            vAlinha = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            vFrase = mSubQuebraTexto(vGraf, mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)), pos_w)

            mFrase = vFrase

            Dim iConta As Integer
            iConta = 0

            'Verifica o limite de quebra com base no grid
            Do While mFrase <> ""
               If InStr(mFrase, vbCrLf) > 0 Then
                  sLinha = Mid(mFrase, 1, InStr(mFrase, vbCrLf) - 1)
                  mFrase = Mid(mFrase, InStr(mFrase, vbCrLf) + 2)

               Else
                  sLinha = mFrase
                  mFrase = ""
               End If

               'Verifica a quantidade de linhas excedido
               If _
                  gMargSup + gGridLinIni + ((gGridRow - 1) + iConta) * gGridLinTam > _
                  vGraf.PageSize.Height - gMargInf - gnTamFooter _
                  Then

                  'Imprime a Outline
                  If gGridOutline = 1 Then

                     ' Before the break, the outline of the current rows is closed: each separator
                     ' is drawn from row gLinOld down to the last Y drawn, and a rule is drawn
                     ' across at that Y.
                     Dim pY_Ant As Single
                     pY_Ant = gsPos_PDF.Y

                     'Imprime as colunas da grid
                     For i = 0 To UBound(gGridPosCol) - 1
                        vGraf.DrawLine( _
                                        gsLinePen_PDF, _
                                        (gGridPosCol(i) + gMargEsq), _
                                        (gMargSup + gGridLinIni + ((gLinOld - 1) * gGridLinTam)), _
                                        (gGridPosCol(i) + gMargEsq), _
                                        pY_Ant)
                     Next i

                     'imprime a ultima linha
                     vGraf.DrawLine(gsLinePen_PDF, _
                                     gGridColIni + gMargEsq, _
                                     pY_Ant, _
                                     gGridColTam + gMargEsq, _
                                     pY_Ant)
                  End If

                  'Faz uma quebra de pagina
                  mSubPrintFooter(vGraf)
                  ' Worked limit: an A4 page is about 842 pt high. With bottom margin 28.35,
                  ' footer 56.7, top margin 0, grid start 85 and row height 14.17, the limit is
                  ' about 757, so the 48th row (85 + 47 × 14.17 ≈ 751) fits and the 49th (≈ 765)
                  ' triggers the break.
                  gHasMorePages_PDF = True
                  gPag += 1

                  'Atualiza o formulario de Status
                  If Not frmGENStatus.mnCancel Then
                     frmGENStatus.lblStatus.Text = "Imprimindo...(Pag. " & Trim(gPag) & ") "
                     frmGENStatus.Refresh()
                     Application.DoEvents()
                  End If

                  ' The continuation repeats the original x, width and alignment text with
                  ' @SysLinText as its text. SysLinText receives the line that did not fit joined
                  ' to the remaining text, so it is printed on the next page. The count returned
                  ' includes the row that overflowed.
                  msLinComando_Acao = "PrintGrid(" & mFunPegaParametro(mParam_mem)
                  msLinComando_Acao = msLinComando_Acao & "," & mFunPegaParametro(mParam_mem)
                  msLinComando_Acao = msLinComando_Acao & "," & mFunPegaParametro(mParam_mem)
                  msLinComando_Acao = msLinComando_Acao & ", @SysLinText) "

                  'Guarda o variavel de saida de PrintGrid o restante da sLinha que nao coube
                  mSubArmazenaValorVariavel("SysLinText", sLinha + mFrase)

                  iConta = iConta + 1

                  mFunTrataFuncao = iConta
                  Exit Function

               End If

               ' Row Y is top margin + grid start + (row − 1 + lines already printed) × row
               ' height, lowered by 0.8 of the text height as in PRINT. X is grid start + (column
               ' − 1) × column width + x, so each later column shifts right by a whole column
               ' width.
               gsPos_PDF.Y = gMargSup + gGridLinIni + (((gGridRow - 1) + iConta) * gGridLinTam)

               Dim mFont As New XSize
               mFont = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

               gsPos_PDF.Y = gsPos_PDF.Y + (mFont.Height * 0.8)

               pos_col = gGridColIni + ((gGridCol - 1) * gGridColTam) + pos_x

               ' Same alignment rule as PRINT within the cell width, but lines are not cut here
               ' because mSubQuebraTexto has already wrapped them.
               If vAlinha = "L" Then
                  gsPos_PDF.X = (pos_col + gMargEsq)
                  vGraf.DrawString(sLinha, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
               ElseIf vAlinha = "R" Then
                  Dim fSize As New PdfSharp.Drawing.XSize
                  fSize = vGraf.MeasureString(sLinha, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))
                  gsPos_PDF.X = pos_col + pos_w - fSize.Width + gMargEsq
                  vGraf.DrawString(sLinha, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
               Else
                  Dim fSize As New PdfSharp.Drawing.XSize
                  fSize = vGraf.MeasureString(sLinha, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))
                  gsPos_PDF.X = (pos_col + ((pos_w - fSize.Width) / 2)) + gMargEsq
                  vGraf.DrawString(sLinha, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF), gsBrush_PDF, gsPos_PDF)
               End If

               iConta = iConta + 1

            Loop


            'guarda o numero de quebras de linha para aumentar na PrintGrid
            mFunTrataFuncao = iConta

         ' LINE(x1, y1, x2, y2) in centimetres, with the margins added to both ends. Afterwards Y
         ' is set one text height above the end point, so CURRENTY then points just above the
         ' line.
         Case "LINE"
            'Print "LINE (,1000,A)"

            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Single
            Dim pos_h As Single
            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            pos_w = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_h = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup

            vGraf.DrawLine(gsLinePen_PDF, pos_x, pos_y, pos_w, pos_h)

            'Armazena a ultima posica para impressao em PDF
            Dim pFont As New PdfSharp.Drawing.XFont(gsFont_name, gsFont_size, gsFontStyle_PDF)
            Dim llsize As New XSize
            llsize = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))
            gsPos_PDF.Y = pos_h - llsize.Height


         ' PrintCodBarra(left, top, code, size): the last argument reaches mPrintCodBarra as the
         ' width, and the height falls back to its 1.3 cm default.
         Case UCase("PrintCodBarra")
            'PrintCodBarra(<Coluna>, <Linha>, <codigo de barra>, TAM)

            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_h As Single

            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            Dim vCodBarra As String
            vCodBarra = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            pos_h = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF

            mPrintCodBarra(vGraf, vCodBarra, pos_x, pos_y, pos_h, 0)

         ' PrintCodBarra_new takes separate width and height; a zero for either uses the
         ' mPrintCodBarra default.
         Case UCase("PrintCodBarra_new")
            'PrintCodBarra_new(<Coluna>, <Linha>, <codigo de barra>, <Largura>, <Altura>)

            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_w As Single
            Dim pos_h As Single

            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            Dim vCodBarra As String
            vCodBarra = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            pos_w = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF
            pos_h = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF

            mPrintCodBarra(vGraf, vCodBarra, pos_x, pos_y, pos_w, pos_h)


         ' BOX(x1, y1, x2, y2, flag) draws an outline rectangle from the first corner. With flag >
         ' 0 the size is first minus second corner, otherwise second minus first, so
         ' BOX(1,1,5,3,0) draws a 4 cm by 2 cm box at (1,1) plus the margins.
         Case "BOX"

            Dim pos_x As Single
            Dim pos_y As Single
            Dim pos_x2 As Single
            Dim pos_y2 As Single

            pos_x = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_y = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup
            pos_x2 = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargEsq
            pos_y2 = Val(mFunStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))) * gCen2Pix_PDF + gMargSup

            Dim varia As String

            varia = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            If Val(varia) > 0 Then
               vGraf.DrawRectangle(gsLinePen_PDF, pos_x, pos_y, pos_x - pos_x2, pos_y - pos_y2)
            Else
               vGraf.DrawRectangle(gsLinePen_PDF, pos_x, pos_y, pos_x2 - pos_x, pos_y2 - pos_y)
            End If

         ' FORMAT(value, mask). A mask containing CGC or CPF goes to gFunFormataCGCCPF. Otherwise
         ' the first :nn or :NN, the first /YYYY, the first /mm and a leading DD are rewritten
         ' into .NET tokens, so "DD/mm/YYYY hh:nn" becomes "dd/MM/yyyy hh:mm".
         Case "FORMAT"
            'Format(Val(), "#,##0")

            Dim mFormat As Object
            Dim TipoMascara As String

            mFormat = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            TipoMascara = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            If InStr(TipoMascara, "CGC") > 0 Or InStr(TipoMascara, "CPF") > 0 Then
               mFunTrataFuncao = gFunFormataCGCCPF(mFormat)
               Exit Function
            End If

            If InStr(TipoMascara, ":nn") Then
               'Para caso seja minutos que sao escritos em nn
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, ":nn") - 1) & ":mm" & Mid(TipoMascara, InStr(TipoMascara, ":nn") + 3)
            End If

            If InStr(TipoMascara, ":NN") Then
               'Para caso seja minutos que sao escritos em nn
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, ":NN") - 1) & ":mm" & Mid(TipoMascara, InStr(TipoMascara, ":NN") + 3)
            End If

            If InStr(TipoMascara, "/YYYY") Then
               'Ano escrito em maiusculas
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, "/YYYY") - 1) & "/yyyy" & Mid(TipoMascara, InStr(TipoMascara, "/YYYY") + 5)
            End If

            If InStr(TipoMascara, "/mm") Then
               'Mes escrito em minusculas
               TipoMascara = Mid(TipoMascara, 1, InStr(TipoMascara, "/mm") - 1) & "/MM" & Mid(TipoMascara, InStr(TipoMascara, "/mm") + 3)
            End If

            If Left(TipoMascara, 2) = "DD" Then
               TipoMascara = "dd" & Mid(TipoMascara, 3)
            End If
            ' An empty mask returns the value unchanged. #,##0.00 and #,##0 format Val of the
            ' value, and masks with @ go to gFunFormataMASK. #000 returns the bare number without
            ' padding. An all-zero mask pads numbers, so 0000 turns 42 into 0042, and returns
            ' Nothing for non-numbers.
            If Trim(TipoMascara) = "" Then
               mFunTrataFuncao = mFormat
            Else
               If TipoMascara = "#,##0.00" Then
                  mFunTrataFuncao = Format(Val(mFormat), "##,##0.00")
               ElseIf InStr(TipoMascara, "@") > 0 Then
                  mFunTrataFuncao = gFunFormataMASK(CStr(mFormat), TipoMascara)
               ElseIf TipoMascara = "#,##0" Then
                  mFunTrataFuncao = Format(Val(mFormat), "#,##0")
               ElseIf TipoMascara = "#000" Then
                  mFunTrataFuncao = Trim(Val(mFormat))
               ElseIf TipoMascara = New String("0"c, Len(Trim(TipoMascara))) Then
                  If IsNumeric(mFormat) Then
                     mFunTrataFuncao = Format(Val(mFormat), New String("0"c, Len(Trim(TipoMascara))))
                  End If
               ElseIf InStr(TipoMascara, "0") > 0 And InStr(TipoMascara, ".") = 0 And InStr(TipoMascara, ",") = 0 Then
                  ' Masks of digits or # without . or , go to gFunFormataMASK, percentages format
                  ' Val of the value, and anything else, such as a date mask, is passed to Format
                  ' with the original value.
                  mFunTrataFuncao = gFunFormataMASK(CStr(mFormat), TipoMascara)
               ElseIf (InStr(TipoMascara, "#") > 0 Or InStr(TipoMascara, "0") > 0) And InStr(TipoMascara, ".") = 0 And InStr(TipoMascara, ",") = 0 Then
                  mFunTrataFuncao = gFunFormataMASK(CStr(mFormat), TipoMascara)
               ElseIf InStr(TipoMascara, "0%") > 0 Then
                  mFunTrataFuncao = Format(Val(mFormat), TipoMascara)
               Else
                  mFunTrataFuncao = Format(mFormat, TipoMascara)
               End If
            End If

         Case "TRIM"

            Dim mFormat As Object

            mFormat = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            mFunTrataFuncao = Trim(mFormat)
         ' STUFF(axis, width, text) pads the trimmed text to the width. R pads on the left, C
         ' splits the padding with the odd space on the right, and anything else pads on the
         ' right. Text as long as the width or longer is cut to it, so STUFF(C, 8, abc) gives two
         ' spaces, abc, three spaces.
         Case "STUFF"

            Dim eixo As String
            Dim espaco As Integer
            Dim frase As String

            eixo = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            espaco = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            frase = Trim(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))

            If espaco > Len(frase) Then
               If eixo = "R" Then
                  mFunTrataFuncao = Space(espaco - Len(frase)) & frase
               ElseIf eixo = "C" Then
                  Dim centro As Integer
                  centro = Int((espaco - Len(frase)) / 2)
                  mFunTrataFuncao = Space(centro) & frase & Space(espaco - Len(frase) - centro)
               Else
                  mFunTrataFuncao = frase & Space(espaco - Len(frase))
               End If
            Else
               mFunTrataFuncao = Mid(frase, 1, espaco)
            End If

         ' MID(text, start, length) with a 1-based start, as in Visual Basic Mid.
         Case "MID"
            Dim mFormat As String
            Dim mint As Integer
            Dim espaco As Integer

            mFormat = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            mint = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            espaco = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            mFunTrataFuncao = Mid(mFormat, mint, espaco)

         ' COMPARA(a, b, op) compares Val of both sides, with op 1 or =, 2 or >, 3 or <, 4 or <>,
         ' and returns 1 or 0 for IIF. A symbol works because its Val is 0, which matches no
         ' operator number. The <> case compares the raw values rather than Val.
         Case "COMPARA"

            Dim Parametro1 As String
            Dim parametro2 As String
            Dim parametro3 As String
            Dim c_par1 As Object
            Dim c_par2 As Object
            Dim C_Sinal As String

            Parametro1 = mFunPegaParametro(mParametro)
            parametro2 = mFunPegaParametro(mParametro)
            parametro3 = mFunPegaParametro(mParametro)

            c_par1 = mFunTrataFuncao(vGraf, Parametro1)
            c_par2 = mFunTrataFuncao(vGraf, parametro2)

            C_Sinal = mFunTrataFuncao(vGraf, parametro3)
            If Information.VarType(c_par1) = VariantType.Null Then
               c_par1 = ""
            End If

            If (Val(C_Sinal) = 1 Or C_Sinal = "=") And Val(c_par1) = Val(c_par2) Then
               mFunTrataFuncao = 1

            ElseIf (Val(C_Sinal) = 2 Or C_Sinal = ">") And Val(c_par1) > Val(c_par2) Then
               mFunTrataFuncao = 1

            ElseIf (Val(C_Sinal) = 3 Or C_Sinal = "<") And Val(c_par1) < Val(c_par2) Then
               mFunTrataFuncao = 1
            ElseIf (Val(C_Sinal) = 4 Or C_Sinal = "<>") And c_par1 <> c_par2 Then
               mFunTrataFuncao = 1
            Else
               mFunTrataFuncao = 0
            End If

         ' STRCOMPARA uses the same operators on text, so "10" < "9" holds here while COMPARA
         ' finds 10 > 9.
         Case "STRCOMPARA"

            Dim Parametro1 As String
            Dim parametro2 As String
            Dim parametro3 As String
            Dim c_par1 As String
            Dim c_par2 As String
            Dim C_Sinal As String

            Parametro1 = mFunPegaParametro(mParametro)
            parametro2 = mFunPegaParametro(mParametro)
            parametro3 = mFunPegaParametro(mParametro)

            c_par1 = mFunTrataFuncao(vGraf, Parametro1)
            c_par2 = mFunTrataFuncao(vGraf, parametro2)
            C_Sinal = mFunTrataFuncao(vGraf, parametro3)

            If Information.VarType(c_par1) = VariantType.Null Then
               c_par1 = ""
            End If

            If (Val(C_Sinal) = 1 Or C_Sinal = "=") And c_par1 = c_par2 Then
               mFunTrataFuncao = 1

            ElseIf (Val(C_Sinal) = 2 Or C_Sinal = ">") And c_par1 > c_par2 Then
               mFunTrataFuncao = 1

            ElseIf (Val(C_Sinal) = 3 Or C_Sinal = "<") And c_par1 < c_par2 Then
               mFunTrataFuncao = 1
            ElseIf (Val(C_Sinal) = 4 Or C_Sinal = "<>") And c_par1 <> c_par2 Then
               mFunTrataFuncao = 1
            Else
               mFunTrataFuncao = 0
            End If

         ' IIF(cond, then, else) evaluates only the chosen branch. For a false condition the
         ' then-argument is taken off unevaluated, which matters because branches may draw or set
         ' variables. Only a condition of exactly 1 picks the first branch.
         Case "IIF"
            'Executa uma expressao condicional com 2 retornos, se a condicao for verdadeira
            Dim mExpCondicao As Integer
            Dim mValor As Object
            Dim mValor1 As Object

            mExpCondicao = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)) 'Executa a expressao condicional

            If mExpCondicao = 1 Then
               mValor = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
               mFunTrataFuncao = mValor
            Else
               mValor1 = mFunPegaParametro(mParametro)
               mValor1 = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
               mFunTrataFuncao = mValor1
            End If

         ' VALOREXTENSO(value, width): a decimal comma becomes a point before Val, the amount is
         ' spelled out by gFunExtenso, upper-cased and filled with * up to the width. The width
         ' must be at least the length of the words, since New String throws for a negative count.
         Case "VALOREXTENSO"

            Dim c_Param As Object
            Dim Cont_cas As Integer
            Dim frase As String

            c_Param = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            Dim auxnum As Decimal
            auxnum = Val(gFunStrSubstitui(c_Param, ",", "."))
            Cont_cas = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            frase = Trim(UCase(gFunExtenso(Trim(auxnum))))
            frase = frase & New String("*"c, Cont_cas - Len(frase))
            mFunTrataFuncao = frase

         ' CURRENTY and CURRENTX turn the last drawing position back into centimetres, margins
         ' included.
         Case "CURRENTY"

            mFunTrataFuncao = gsPos_PDF.Y / gCen2Pix_PDF

         Case "CURRENTX"

            mFunTrataFuncao = gsPos_PDF.X / gCen2Pix_PDF

         ' QUERY(table, column) reads the current gPrtQuery row through gFunMostra_tbl; past the
         ' last row it returns Nothing without evaluating its arguments.
         Case "QUERY"

            'Query(<Nome do tableDef>,<Nome Coluna>)

            Dim nometble As Object
            Dim nomecol As Object

            'Verifica se nao Ultrapassou o Maximo de Recordsets
            If Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then

               nometble = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
               nomecol = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))

               'Verifica se tem registro no recordset
               mFunTrataFuncao = gFunMostra_tbl(gPrtQuery, nometble, nomecol)
            End If
         ' FONTNAME changes gsFont_name only when the built XFont reports the requested name in
         ' Name2; otherwise the previous font stays in use.
         Case "FONTNAME"
            Dim mFont As String
            mFont = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            'TENTAR OBTER O OBJTO XFont
            Dim pFont As New XFont(mFont, gsFont_size, gsFontStyle_PDF)
            If pFont.Name2 = mFont Then
               gsFont_name = mFont
            End If

         Case "FONTSIZE"
            gsFont_size = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))


         ' Each font-flag case rebuilds the style from all three flags, so turning bold on keeps
         ' italic and underline as they were. An argument of 0 turns the flag off and any other
         ' number turns it on.
         Case "FONTBOLD"
            If Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) = 0 Then
               gsFont_bold = False
            Else
               gsFont_bold = True
            End If
            If gsFont_bold Then
               gsFontStyle_PDF = XFontStyle.Bold
            Else
               gsFontStyle_PDF = XFontStyle.Regular
            End If
            If gsFont_italic Then
               gsFontStyle_PDF = gsFontStyle_PDF Or XFontStyle.Italic
            End If
            If gsFont_underline Then
               gsFontStyle_PDF = gsFontStyle_PDF Or XFontStyle.Underline
            End If

         Case "FONTITALIC"
            If Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) = 0 Then
               gsFont_italic = False
            Else
               gsFont_italic = True
            End If
            If gsFont_bold Then
               gsFontStyle_PDF = XFontStyle.Bold
            Else
               gsFontStyle_PDF = XFontStyle.Regular
            End If
            If gsFont_italic Then
               gsFontStyle_PDF = gsFontStyle_PDF Or XFontStyle.Italic
            End If
            If gsFont_underline Then
               gsFontStyle_PDF = gsFontStyle_PDF Or XFontStyle.Underline
            End If


         Case "FONTUNDERLINE"
            If Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))) = 0 Then
               gsFont_underline = False
            Else
               gsFont_underline = True
            End If
            If gsFont_bold Then
               gsFontStyle_PDF = XFontStyle.Bold
            Else
               gsFontStyle_PDF = XFontStyle.Regular
            End If
            If gsFont_italic Then
               gsFontStyle_PDF = gsFontStyle_PDF Or XFontStyle.Italic
            End If
            If gsFont_underline Then
               gsFontStyle_PDF = gsFontStyle_PDF Or XFontStyle.Underline
            End If


         Case "NOW"
            mFunTrataFuncao = Now


         Case "PAGE"
            mFunTrataFuncao = gPag


         ' STRING(count, char) repeats the first character of the second argument, so STRING(5, -)
         ' gives five hyphens.
         Case "STRING"

            Dim iCont As Integer
            Dim mFrase As String

            iCont = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            mFrase = mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro))
            mFunTrataFuncao = New String(CChar(mFrase), iCont)

         ' TAB and NL return control characters for building text; NL's CR LF pair makes PRINT
         ' start a new line, since PRINT splits on that pair.
         Case UCase("TAB")
            mFunTrataFuncao = ControlChars.Tab

         Case UCase("NL")
            mFunTrataFuncao = vbNewLine

         ' These two cases act outside the PDF: one copies the text to the clipboard, the other
         ' shows it in a message box.
         Case UCase("ClipboardSetText")
            Dim upd_Var As String
            upd_Var = CStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            Clipboard.SetText(upd_Var)

         Case UCase("MSGBOX")
            Dim upd_Var As String
            upd_Var = CStr(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            MsgBox(upd_Var)
      End Select

   End Function

   ''' <summary>
   ''' Draws an Interleaved 2 of 5 barcode made by BarcodeLib at (vX, vY) in points. A zero width
   ''' defaults to 12 cm and a zero height to 1.3 cm. The encoded bitmap is drawn at its own pixel
   ''' height and 0.73 of its pixel width. An encoding error is shown in a message box and nothing
   ''' is drawn.
   ''' </summary>
   Sub mPrintCodBarra(ByRef vGraf As XGraphics, _
                      ByVal vCodBarra As String, _
                      ByVal vX As Single, _
                      ByVal vY As Single, _
                      Optional ByVal vLar As Single = 0, _
                      Optional ByVal vAlt As Single = 0)


      Dim upd_img As New XRect
      Dim oPb As New PictureBox
      ' The white 1×1 bitmap is a placeholder image for the holder PictureBox until Encode
      ' replaces it.
      Dim bmp As New Bitmap(1, 1)
      bmp.SetPixel(0, 0, Color.White)
      oPb.Image = bmp
      Dim bcCode As New BarcodeLib.Barcode
      Dim vTipoCodigo As BarcodeLib.TYPE = BarcodeLib.TYPE.UNSPECIFIED

      vTipoCodigo = BarcodeLib.TYPE.Interleaved2of5

      If vAlt = 0 Then
         vAlt = 1.3 * gCen2Pix_PDF
      End If

      If vLar = 0 Then
         vLar = 12 * gCen2Pix_PDF
      End If

      Try
         ' Mandamos analizar al componente
         If vTipoCodigo <> BarcodeLib.TYPE.UNSPECIFIED Then
            ' Mandamos generar la imagen

            oPb.Image = bcCode.Encode(vTipoCodigo, vCodBarra.Trim, Color.Black, Color.White, vLar, vAlt)
            oPb.Width = oPb.Image.Width
            oPb.Height = oPb.Image.Height
            upd_img.Height = oPb.Image.Height

            upd_img.Width = oPb.Image.Width * 0.73
            upd_img.X = vX
            upd_img.Y = vY

            vGraf.DrawImage(oPb.Image, upd_img)

         End If
      Catch err As Exception
         MessageBox.Show(err.Message)
      End Try

   End Sub


   ''' <summary>
   ''' Code 128C variant with a fixed height of 1.2 cm and the width given in points, drawn the same
   ''' way at 0.73 of the image width.
   ''' </summary>
   Sub mSubPrintCodBar128C( _
                     ByVal vCodBarra As String, _
                     ByVal vGraf As XGraphics, _
                     ByVal vX As Single, _
                     ByVal vY As Single, _
                     ByVal vLarg As Single _
                              )
      Dim upd_img As New XRect
      Dim oPb As New PictureBox
      Dim bmp As New Bitmap(1, 1)
      bmp.SetPixel(0, 0, Color.White)
      oPb.Image = bmp
      Dim bcCode As New BarcodeLib.Barcode
      Dim vTipoCodigo As BarcodeLib.TYPE = BarcodeLib.TYPE.UNSPECIFIED

      vTipoCodigo = BarcodeLib.TYPE.CODE128C

      Dim vAlt As Single
      vAlt = 1.2 * gCen2Pix_PDF

      Try
         ' Mandamos analizar al componente
         If vTipoCodigo <> BarcodeLib.TYPE.UNSPECIFIED Then
            ' Mandamos generar la imagen

            oPb.Image = bcCode.Encode(vTipoCodigo, vCodBarra.Trim, Color.Black, Color.White, CInt(vLarg), CInt(vAlt))
            oPb.Width = oPb.Image.Width
            oPb.Height = oPb.Image.Height
            upd_img.Height = oPb.Image.Height

            upd_img.Width = oPb.Image.Width * 0.73
            upd_img.X = vX
            upd_img.Y = vY

            vGraf.DrawImage(oPb.Image, upd_img)

         End If
      Catch err As Exception
         MessageBox.Show(err.Message)
      End Try

   End Sub

   ''' <summary>
   ''' Runs a #PRINT block: reads lines up to }, skips lines starting with {, and evaluates each
   ''' with mFunTrataFuncao. It records itself in mmPrintLinha_Acao so that after a page break the
   ''' next page resumes reading from the current script position. Returns False only on a page
   ''' break; an evaluation error shows the failing line and the loop goes on.
   ''' </summary>
   Private Function mSubInterpImpressao(ByRef vGraf As XGraphics) As Boolean
      Dim upd_Conf As String
      Dim oExiste As Boolean
      mmPrintLinha_Acao = "mSubInterpImpressao"

      Do

         If gNumFil = 0 Then
            If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
               Exit Do
            End If
            upd_Conf = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
         Else
            If EOF(gNumFil) Then
               Exit Do
            Else
               upd_Conf = LineInput(gNumFil)
            End If
         End If

         If Trim(UCase(upd_Conf)) = "}" Then Exit Do

         If Mid(Trim(UCase(upd_Conf)), 1, 1) <> "{" Then

            ' Billing address section: gPrtQuery is scanned from the current row for TipoEnd CB,
            ' and when one is found the next script line becomes the line to print. Without one,
            ' script lines are skipped up to the Dados de Entrega marker. The row cursor then
            ' moves past the address row.
            If upd_Conf = "Endereço de Cobrança" Then
               'Verifica se existe algum endereço de cobrança e imprime

               If gPrtQuery_cur <= gPrtQuery.Rows.Count - 1 AndAlso VarType(gPrtQuery(gPrtQuery_cur).Item("TipoEnd")) <> VariantType.Null Then
                  oExiste = False
                  Do While Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1
                     If gPrtQuery(gPrtQuery_cur).Item("TipoEnd") = "CB" Then

                        If gNumFil = 0 Then
                           upd_Conf = mQueryCmd(mQueryCmd_cur).Item("Texto").ToString
                        Else
                           upd_Conf = LineInput(gNumFil)
                        End If

                        oExiste = True
                        Exit Do
                     End If
                     gPrtQuery_cur = gPrtQuery_cur + 1
                  Loop
               End If

               'Verifica se existe um endereco valido
               If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 OrElse VarType(gPrtQuery(gPrtQuery_cur).Item("TipoEnd")) = VariantType.Null Or Not oExiste Then
                  'Nao existe entao sai fora
                  Do While upd_Conf <> "Dados de Entrega"
                     upd_Conf = LineInput(gNumFil)
                  Loop
               End If

               'Incrementa o registro corrente pois entre o comando OnPrint e o PRINT existe um que pega o registro de endereco
               gPrtQuery_cur = gPrtQuery_cur + 1
            End If

            ' The delivery section works the same way with TipoEnd EN, skipping to Dados da
            ' Transportadora when none is found. A line mentioning FlaEnt is rewritten: the ten
            ' characters before FlaEnt and everything after it are replaced by a quoted label
            ' chosen from FlaEnt (0, 1 or other) and a closing parenthesis.
            If upd_Conf = "Dados de Entrega" Then
               'Verifica se existe algum endereço de entrega e imprime

               If gPrtQuery_cur <= gPrtQuery.Rows.Count - 1 AndAlso VarType(gPrtQuery(gPrtQuery_cur).Item("TipoEnd")) <> VariantType.Null Then
                  oExiste = False
                  Do While Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1
                     If gPrtQuery(gPrtQuery_cur).Item("TipoEnd") = "EN" Then
                        upd_Conf = LineInput(gNumFil)
                        If InStr(upd_Conf, "FlaEnt") Then
                           Dim vFlaEnt As String
                           If gPrtQuery(gPrtQuery_cur).Item("FlaEnt") = 0 Then
                              vFlaEnt = "Cliente Retira"
                           ElseIf gPrtQuery(gPrtQuery_cur).Item("FlaEnt") = 1 Then
                              vFlaEnt = "Transportadora Indicada"
                           Else
                              vFlaEnt = "Fabrica Entrega"
                           End If
                           upd_Conf = Mid$(upd_Conf, 1, InStr(upd_Conf, "FlaEnt") - 11) & """" & vFlaEnt & """" & ")"

                        End If

                        oExiste = True
                        Exit Do
                     End If
                     gPrtQuery_cur = gPrtQuery_cur + 1
                  Loop
               End If

               'Verifica se existe um endereco valido
               If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 OrElse VarType(gPrtQuery(gPrtQuery_cur).Item("TipoEnd")) = VariantType.Null Or Not oExiste Then
                  'Nao existe entao sai fora
                  Do While upd_Conf <> "Dados da Transportadora"
                     upd_Conf = LineInput(gNumFil)
                  Loop
               End If

               'Incrementa o registro corrente pois entre o comando OnPrint e o PRINT existe um que pega o registro de endereco
               gPrtQuery_cur = gPrtQuery_cur + 1

            End If


            'Interpreta o comando
            Try
               mFunTrataFuncao(vGraf, upd_Conf)
               'Se vier verdadeiro sai fora, pois quebrou o bloco
               If gHasMorePages_PDF Then
                  ' The row cursor moves past the line that raised the break, so it is not run
                  ' again on the next page.
                  If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1
                  Return False
               End If
            Catch e As Exception
               MsgBox("Erro na linha: " & upd_Conf)
            End Try

         End If

         If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1
      Loop
      mSubInterpImpressao = True
   End Function


   ''' <summary>
   ''' Runs a #PRINTGRID block for every remaining gPrtQuery row, laying records out as grid cells.
   ''' A fresh call reads the geometry line and buffers the block into mmPrintLinha; a call with
   ''' vContinue True reuses them. Static w keeps the index of the next block line after a page
   ''' break, so the interrupted record resumes mid-way. Returns False only when a page break is
   ''' pending.
   ''' </summary>
   Private Function mSubInterpImpressaoGrid(ByRef vGraf As XGraphics, Optional ByVal vContinue As Boolean = False) As Boolean
      Static w As Integer
      Dim mFlaContinue As Boolean
      mmPrintLinha_Acao = "mSubInterpImpressaoGrid"

      'mFlaContinue é usado para forçar que o report do grid continue no mesmo lugar
      'se o comando Print não for usado de forma contínua
      If Not vContinue Then
         '*********************
         'Le a linha do Comando PrintGrid
         '*********************
         Dim upd_Conf As String

         If gNumFil = 0 Then
            If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
               mSubInterpImpressaoGrid = True
               Exit Function
            End If
            upd_Conf = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            mQueryCmd_cur = mQueryCmd_cur + 1

         Else
            upd_Conf = LineInput(gNumFil)
         End If

         'Elimina os ultimos parenteses
         If InStr(upd_Conf, ")") > 0 Then Mid(upd_Conf, InStr(upd_Conf, ")"), 1) = " "
         ' Only the first ) and the first ( are blanked, turning a line such as "(1, 9, 1, 3, 0.5,
         ' 0, 1, 1, 5)" into a plain comma list that gFunPegaPalDelimitado consumes field by
         ' field.
         If InStr(upd_Conf, "(") > 0 Then Mid(upd_Conf, InStr(upd_Conf, "("), 1) = " "
         Dim Parametro As String


         'se gGridQtdCol = 0 entao a grid serah executada uma para cada registro

         'gGridColIni
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         ' Fields in order: column start, column width, column count, row start, row height, rows
         ' per column and outline flag; lengths are converted from centimetres to points.
         gGridColIni = Val(Parametro) * gCen2Pix_PDF

         'gGridColTam
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         gGridColTam = Val(Parametro) * gCen2Pix_PDF

         'gGridQtdCol
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         gGridQtdCol = CInt(Val(Parametro))

         'gGridLinIni
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         gGridLinIni = Val(Parametro) * gCen2Pix_PDF

         'gGridLinTam
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         gGridLinTam = Val(Parametro) * gCen2Pix_PDF

         'gGridQtdLin
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         gGridQtdLin = CInt(Val(Parametro))

         'gGridOutline
         Parametro = mFunTrataFuncao(vGraf, gFunPegaPalDelimitado(upd_Conf, ","))
         Parametro = mFunStr(Parametro)
         gGridOutline = CInt(Val(Parametro))

         'gGridPosCol - Pega todos as colunas definidas e salva no array que as coordenadas dos limites das colunas
         ReDim gGridPosCol(0)
         ' With the outline on, every remaining field is a separator X in centimetres; 1, 5, 9
         ' give three vertical rules, and the array keeps one spare slot.
         If gGridOutline = 1 Then
            'Pega as posicoes das separacoes das colunas
            Parametro = gFunPegaPalDelimitado(upd_Conf, ",")
            While Parametro <> ""
               ReDim Preserve gGridPosCol(UBound(gGridPosCol) + 1)
               gGridPosCol(UBound(gGridPosCol) - 1) = Val(Parametro) * gCen2Pix_PDF
               Parametro = gFunPegaPalDelimitado(upd_Conf, ",")
            End While
         End If


         '*****************
         '* Guarda diretamente os comandos de impressão em variaveis
         ReDim mmPrintLinha(0)
         ' The block lines are stored rather than run, because they are replayed once for each
         ' record.
         Do

            If gNumFil = 0 Then
               If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
                  Exit Do
               End If
               upd_Conf = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
               If EOF(gNumFil) Then
                  Exit Do
               Else
                  upd_Conf = LineInput(gNumFil)
               End If
            End If

            If Trim(UCase(upd_Conf)) = "}" Then Exit Do


            'Amazena todas as linhas de impressão para serem executadas pela funcao Print
            If Mid(Trim(UCase(upd_Conf)), 1, 1) <> "{" Then
               ReDim Preserve mmPrintLinha(UBound(mmPrintLinha) + 1)
               mmPrintLinha(UBound(mmPrintLinha) - 1) = upd_Conf
            End If
            If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1
         Loop

         'FIM DA LEITURA DO ARQUIVO************************************************
         w = 0

      End If

      '******************************************

      gGridCol = 1
      gGridRow = 1


      If Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then

         'Imprime linha de cabeçalho
         If gGridOutline = 1 Then

            Dim mSize As New PdfSharp.Drawing.XSize
            mSize = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

            Dim cpx As Single
            Dim cpy As Single
            Dim cpw As Single

            ' Top rule of the grid, drawn half a text height above the first row position and
            ' spanning from the column start to the column width value.
            cpx = gGridColIni + gMargEsq
            cpy = gMargSup + gGridLinIni - (mSize.Height / 2)
            cpw = gGridColTam + gMargEsq
            vGraf.DrawLine(gsLinePen_PDF, cpx, cpy, cpw, cpy)

         End If

         Do While Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1


            'Verifica cancelamento
            If frmGENStatus.mnCancel Then
               mSubInterpImpressaoGrid = True
               Exit Function
            End If

            'Verifica se não foi usado o comando para o ultimo registro
            If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then
               Exit Do
            End If


            Dim aFraco As Integer
            aFraco = 1

            ' A continuation left pending by an overflow on the previous page is printed first,
            ' after the header, and its row count competes with the record's cells for the row
            ' advance.
            If msLinComando_Acao <> "" Then
               mSubPrintHeader(vGraf)
               gGridRow = 1
               Try
                  Dim aFracoMax As Integer
                  aFracoMax = CInt(mFunTrataFuncao(vGraf, msLinComando_Acao))
                  If aFraco < aFracoMax Then
                     aFraco = aFracoMax
                  End If
                  'Verifica se eh preciso fazer uma quebra de página.
                  If gHasMorePages_PDF Then
                     mSubInterpImpressaoGrid = False
                     Exit Function
                  End If
               Catch e As Exception
                  MsgBox("Erro na linha: " & msLinComando_Acao)
                  mSubInterpImpressaoGrid = True
                  Exit Function
               End Try
            End If

            ' Starts at w, which is 0 for a new record or the line after the one that broke the
            ' page. aFraco ends as the largest row count returned by any line, never below 1;
            ' lines whose result converts to 0 leave it unchanged.
            For x As Integer = w To UBound(mmPrintLinha) - 1
               If Not Trim(mmPrintLinha(x)) = "" Then

                  'Executa os comandos da grid
                  Try
                     Dim aFracoMax As Integer

                     aFracoMax = mFunTrataFuncao(vGraf, mmPrintLinha(x))

                     If aFraco < aFracoMax Then
                        aFraco = aFracoMax
                     End If
                     'Verifica se eh preciso fazer uma quebra de página.
                     If gHasMorePages_PDF Then
                        w = x + 1
                        mSubInterpImpressaoGrid = False
                        Exit Function
                     End If
                  Catch e As Exception
                     MsgBox("Erro na linha: " & mmPrintLinha(x))
                     mSubInterpImpressaoGrid = True
                     Exit Function
                  End Try
               End If
            Next x

            w = 0

            ' Example: a record that starts at row 3 and whose longest cell wrapped to two lines
            ' moves gGridRow to 5, and the vertical rules run from the row 3 position to the row 5
            ' position, both raised half a text height.
            gLinOld = gGridRow
            gGridRow = gGridRow + aFraco

            If gGridOutline = 1 Then
               Dim mSize As New PdfSharp.Drawing.XSize
               mSize = vGraf.MeasureString("A", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

               Dim cpy1 As Single
               Dim cpy2 As Single

               cpy1 = gMargSup + gGridLinIni + ((gLinOld - 1) * gGridLinTam) - (mSize.Height / 2)
               cpy2 = gMargSup + gGridLinIni + ((gGridRow - 1) * gGridLinTam) - (mSize.Height / 2)

               For iCol As Integer = 0 To UBound(gGridPosCol) - 1
                  Dim cpx1 As Single
                  Dim cpx2 As Single
                  cpx1 = gGridPosCol(iCol) + gMargEsq
                  cpx2 = gGridPosCol(iCol) + gMargEsq
                  vGraf.DrawLine(gsLinePen_PDF, cpx1, cpy1, cpx2, cpy2)
               Next iCol

               gsPos_PDF.Y = cpy2
               ' The bottom rule is drawn only while it stays above the bottom margin and footer.
               If cpy2 + (mSize.Height / 2) < vGraf.PageSize.Height - gMargInf - gnTamFooter Then
                  vGraf.DrawLine(gsLinePen_PDF, _
                                 gGridColIni + gMargEsq, _
                                 cpy2, _
                                 gGridColTam + gMargEsq, _
                                 cpy2)
               End If
            End If

            'Rotina para travar
            If gGridRow > gGridQtdLin And gGridQtdLin > 0 Then
               ' With rows per column set, a full column wraps to the next one: with 10 rows per
               ' column and one row per record, the 11th record goes to column 2, row 1, one
               ' column width to the right. Zero disables wrapping.
               gGridRow = 1
               gGridCol = gGridCol + 1
            End If

            ' The record is counted as done only here, so a page break inside it keeps the same
            ' row for the next page.
            gPrtQuery_cur = gPrtQuery_cur + 1

         Loop
      End If

      mSubInterpImpressaoGrid = True

   End Function


   ''' <summary>
   ''' Like the grid interpreter without geometry: the block is buffered once and run for every
   ''' remaining gPrtQuery row, with Static z remembering where a page break stopped. It returns
   ''' False only for a page break; cancellation and evaluation errors return True, so the calling
   ''' page goes on to the next directive.
   ''' </summary>
   Private Function mSubInterpImpressaoWhile(ByRef vGraf As XGraphics, Optional ByVal vContinue As Boolean = False) As Boolean
      Static z As Integer
      Dim upd_Conf As String
      Dim mFlaContinue As Boolean

      mmPrintLinha_Acao = "mSubInterpImpressaoWhile"

      'mFlaContinue é usado para forçar que o report do grid continue no mesmo lugar
      'se o comando Print não for usado de forma contínua
      If Not vContinue Then

         '*****************
         '* Guarda diretamente os comandos de impressão em variaveis
         ReDim mmPrintLinha(0)
         Do

            If gNumFil = 0 Then
               If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
                  Exit Do
               End If
               upd_Conf = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
            Else
               If EOF(gNumFil) Then
                  Exit Do
               Else
                  upd_Conf = LineInput(gNumFil)
               End If
            End If

            If Trim(UCase(upd_Conf)) = "}" Then Exit Do

            'Amazena todas as linhas de impressão para serem executadas pela funcao Print
            If Mid(Trim(UCase(upd_Conf)), 1, 1) <> "{" Then
               ReDim Preserve mmPrintLinha(UBound(mmPrintLinha) + 1)
               mmPrintLinha(UBound(mmPrintLinha) - 1) = upd_Conf
            End If
            If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1
         Loop
         'FIM DA LEITURA DO ARQUIVO************************************************

         z = 0
      End If


      If Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then
         Do While Not gPrtQuery_cur > gPrtQuery.Rows.Count - 1
            'Verifica cancelamento
            If frmGENStatus.mnCancel Then
               Return True
            End If

            'Verifica se não foi usado o comando para o ultimo registro
            If gPrtQuery_cur > gPrtQuery.Rows.Count - 1 Then
               Exit Do
            End If
            For x As Integer = z To UBound(mmPrintLinha) - 1
               Try
                  mFunTrataFuncao(vGraf, mmPrintLinha(x)) 'Executa a Funcao
                  'Verifica se nao eh preciso fazer uma quebra de página.
                  If gHasMorePages_PDF Then
                     z = x + 1
                     Return False
                  End If
               Catch e As Exception
                  MsgBox("Erro na linha: " & mmPrintLinha(x))
                  Return True

               End Try
            Next x
            z = 0

            gPrtQuery_cur = gPrtQuery_cur + 1
         Loop
      End If

      ' Reset so that a later #PRINTWHILE starts at its first line.
      z = 0

      Return True

   End Function

   ''' <summary>
   ''' Reads the #PRINTHEADER size line and the block lines into mmPrintHeader, then draws them at
   ''' once. The size stays in centimetres in gnTamHeader, and resumed blocks start their rows at
   ''' that height.
   ''' </summary>
   Private Sub mSubInterpImpressaoHeader(ByRef vGraf As XGraphics)
      Dim upd_Conf As String

      If gNumFil = 0 Then
         If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
            Exit Sub
         End If
         upd_Conf = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
      Else
         upd_Conf = LineInput(gNumFil)
      End If

      ReDim mmPrintHeader(0)
      If InStr(upd_Conf, ")") > 0 Then Mid(upd_Conf, InStr(upd_Conf, ")"), 1) = " "
      If InStr(upd_Conf, "(") > 0 Then Mid(upd_Conf, InStr(upd_Conf, "("), 1) = " "

      gnTamHeader = Val(gFunPegaPalDelimitado(upd_Conf, ","))

      Do

         If gNumFil = 0 Then
            If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
               Exit Do
            Else
               upd_Conf = CStr(mQueryCmd(mQueryCmd_cur).Item("Texto"))
            End If
         Else
            If EOF(gNumFil) Then
               Exit Do
            Else
               upd_Conf = LineInput(gNumFil)
            End If
         End If

         If Trim(UCase(upd_Conf)) = "}" Then Exit Do

         If Mid(Trim(UCase(upd_Conf)), 1, 1) <> "{" Then
            ReDim Preserve mmPrintHeader(UBound(mmPrintHeader) + 1)
            mmPrintHeader(UBound(mmPrintHeader) - 1) = upd_Conf
         End If

         If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1
      Loop

      mSubPrintHeader(vGraf)
   End Sub


   ''' <summary>
   ''' Replays the stored footer lines on the current page. The Try wraps the whole loop, so one
   ''' failing line stops the remaining lines and the message names it.
   ''' </summary>
   Private Sub mSubPrintFooter(ByRef vGraf As XGraphics)
      Dim i As Integer
      Dim comando As String

      'O vetor mmPrintFooter guarda os comandos de impressao do FOOTER

      '******************************
      'EXECUTA AS LINHAS DE IMPRESSAO DO FOOTER
      '******************************
      Try
         For i = 0 To UBound(mmPrintFooter) - 1
            mFunTrataFuncao(vGraf, mmPrintFooter(i))
         Next i
      Catch e As Exception
         MsgBox("Erro na linha: " & mmPrintFooter(i))
      End Try

      'EXECUTA AS LINHAS DE IMPRESSAO DO FOOTER - FIM
      '******************************
   End Sub


   ''' <summary>
   ''' Replays the stored header lines, with the same error behaviour as the footer.
   ''' </summary>
   Private Sub mSubPrintHeader(ByRef vGraf As XGraphics)
      Dim i As Integer
      Dim comando As String

      'O vetor mmPrintHeader guarda os comandos de impressao do HEADER

      '******************************
      'EXECUTA AS LINHAS DE IMPRESSAO DO HEADER
      '******************************
      Try
         For i = 0 To UBound(mmPrintHeader) - 1
            mFunTrataFuncao(vGraf, mmPrintHeader(i))
         Next i
      Catch e As Exception
         MsgBox("Erro na linha: " & mmPrintHeader(i))
      End Try

      'EXECUTA AS LINHAS DE IMPRESSAO DO HEADER - FIM
      '******************************
   End Sub

   ''' <summary>
   ''' Returns how many characters of vFrase fit in vComp points, breaking after a space when
   ''' possible. vComp is an Integer, so a fractional width is rounded on the way in. When the whole
   ''' text does not fit, the search starts at vComp divided by the width of _, never returns more
   ''' than that estimate, and returns the estimate itself (possibly 0) if no shorter prefix fits.
   ''' </summary>
   Private Function mFunPegaComp(ByRef vGraf As XGraphics, ByVal vFrase As String, ByVal vComp As Integer) As Integer
      Dim size As New PdfSharp.Drawing.XSize
      Dim i As Integer
      Dim y As Integer
      Dim x As Integer

      size = vGraf.MeasureString(vFrase, New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

      Dim sSpace As New PdfSharp.Drawing.XSize

      sSpace = vGraf.MeasureString("_", New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

      If size.Width <= vComp Then
         mFunPegaComp = Len(vFrase)
         Exit Function
      End If

      'vComp conv centimetros para pixels
      i = Int(vComp / sSpace.Width)


      If i > Len(vFrase) Then i = Len(vFrase)


      For y = i To 1 Step -1


         size = vGraf.MeasureString(Mid(vFrase, 1, y), New XFont(gsFont_name, gsFont_size, gsFontStyle_PDF))

         If size.Width <= vComp Then
            ' The space stays at the end of the first part: "ab cd" with room for four characters
            ' returns 3, giving "ab " and "cd".
            If InStr(Mid(vFrase, 1, y), " ") > 0 Then
               For x = y To 1 Step -1
                  If Mid(vFrase, x, 1) = " " Then
                     mFunPegaComp = x
                     Exit Function
                  End If
               Next
            Else
               mFunPegaComp = y
               Exit Function
            End If
         End If
      Next
      mFunPegaComp = i

   End Function

   ''' <summary>
   ''' Wraps text to vCompr points and returns the lines joined by CR LF. Existing CR LF breaks are
   ''' kept, and a segment that is too long is cut by mFunPegaComp with its remainder pushed back
   ''' for the next round. A cut of 0 leaves the segment whole, which keeps the loop moving. Leading
   ''' blank lines are dropped, because an empty result so far is replaced rather than appended to.
   ''' </summary>
   Private Function mSubQuebraTexto(ByRef vGraf As XGraphics, ByVal vTexto As String, ByVal vCompr As Single) As String
      'Faz a quebra do texto pelo Font default do grafico.

      Dim vRet As String

      vRet = ""

      Dim vTexto_aux As String
      vTexto_aux = vTexto
      Do While Not vTexto_aux = ""
         Dim vTexto_Quebra As String
         Dim i As Integer


         'Testa se existe quebra de linha
         'gdi+ nao reconhece vbcrlf entao eh necessario quebrar de acordo com o \r\n
         If InStr(vTexto_aux, vbCrLf) > 0 Then
            vTexto_Quebra = Mid(vTexto_aux, 1, InStr(vTexto_aux, vbCrLf) - 1)
            vTexto_aux = Mid(vTexto_aux, InStr(vTexto_aux, vbCrLf) + 2)
            i = mFunPegaComp(vGraf, vTexto_Quebra, vCompr)
            If i <> Len(vTexto_Quebra) And i > 0 Then
               vTexto_aux = Mid(vTexto_Quebra, i + 1) & vbCrLf & vTexto_aux
               vTexto_Quebra = Mid(vTexto_Quebra, 1, i)
            End If
         Else
            vTexto_Quebra = vTexto_aux
            vTexto_aux = ""
            i = mFunPegaComp(vGraf, vTexto_Quebra, vCompr)
            If i <> Len(vTexto_Quebra) And i > 0 Then
               vTexto_aux = Mid(vTexto_Quebra, i + 1)
               vTexto_Quebra = Mid(vTexto_Quebra, 1, i)
            End If
         End If

         'Armazena em cada linha se existir quebra
         If Trim(vRet) = "" Then
            vRet = vTexto_Quebra
         Else
            vRet = vRet & vbNewLine & vTexto_Quebra
         End If


      Loop
      mSubQuebraTexto = vRet
   End Function


   ''' <summary>
   ''' Setup-time evaluator for SCALEMODE, ORIENTATION and ClipboardClear, run before any page
   ''' exists; the graphics object passed to mFunTrataFuncao is Nothing, so only arguments that need
   ''' no drawing can be used. Expressions without parentheses return Nothing.
   ''' </summary>
   Private Function mFunTrataFuncao_INI(ByVal mFuncao As String, ByVal vPrint As PdfDocument) As Object

      Dim mParametro As Object
      Dim vGraf As XGraphics

      If Mid$(Trim(mFuncao), 1, 1) = Chr(34) Then
         mParametro = Mid$(Trim(mFuncao), 2)
         If Len(mParametro) Then
            If Mid$(mParametro, Len(mParametro), 1) = Chr(34) Then
               'Retira a ultima aspas se existir
               mParametro = Mid$(mParametro, 1, Len(mParametro) - 1)
            End If
         Else
            mParametro = "" 'Se por acaso so existir aspas, entao retorne nada.
         End If
         mFunTrataFuncao_INI = mParametro
      Else
         Dim mFuncao_wrk As String

         If InStr(mFuncao, "(") > 0 Then
            'Pega o nome da funçao
            mFuncao_wrk = UCase(Trim(Mid(mFuncao, 1, InStr(mFuncao, "(") - 1)))
            mParametro = Trim(Mid(mFuncao, InStr(mFuncao, "(") + 1))
            mParametro = Mid(mParametro, 1, Len(mParametro) - 1)
         Else
            Exit Function
         End If

         Select Case mFuncao_wrk
            Case "SCALEMODE"
               gScaleMode = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            Case "ORIENTATION"
               gOrient = Val(mFunTrataFuncao(vGraf, mFunPegaParametro(mParametro)))
            Case UCase("ClipboardClear")
               Clipboard.Clear()

         End Select

      End If
   End Function

   ''' <summary>
   ''' Reads the footer size line and block into mmPrintFooter without drawing them. The size is
   ''' converted to points at once, so 2 becomes about 56.7, and is subtracted from the page height
   ''' in the grid overflow test.
   ''' </summary>
   Private Sub mSubInterpImpressaoFooter()
      Dim upd_Conf As String

      If gNumFil = 0 Then
         If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
            Exit Sub
         End If
         upd_Conf = mQueryCmd.Rows(mQueryCmd_cur).Item("Texto").ToString
      Else
         upd_Conf = LineInput(gNumFil)
      End If

      ReDim mmPrintFooter(0)

      If InStr(upd_Conf, ")") > 0 Then Mid(upd_Conf, InStr(upd_Conf, ")"), 1) = " "
      If InStr(upd_Conf, "(") > 0 Then Mid(upd_Conf, InStr(upd_Conf, "("), 1) = " "
      gnTamFooter = Val(gFunPegaPalDelimitado(upd_Conf, ",")) * gCen2Pix_PDF

      Do

         If gNumFil = 0 Then
            If mQueryCmd_cur > mQueryCmd.Rows.Count - 1 Then
               Exit Do
            Else
               upd_Conf = CStr(mQueryCmd.Rows(mQueryCmd_cur).Item("Texto"))
            End If
         Else
            If EOF(gNumFil) Then
               Exit Do
            Else
               upd_Conf = LineInput(gNumFil)
            End If
         End If

         If Trim(UCase(upd_Conf)) = "}" Then Exit Do

         If Mid(Trim(UCase(upd_Conf)), 1, 1) <> "{" Then
            ReDim Preserve mmPrintFooter(UBound(mmPrintFooter) + 1)
            mmPrintFooter(UBound(mmPrintFooter) - 1) = upd_Conf
         End If

         If gNumFil = 0 Then mQueryCmd_cur = mQueryCmd_cur + 1
      Loop

   End Sub
End Module
