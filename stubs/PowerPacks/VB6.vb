' Stands in for Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6 (Printer, Printers):
' only the members the coupon printing calls. What is printed is kept page by page (in points) and
' sent to the printer through System.Drawing.Printing at EndDoc, as the VB6 Printer object does.

Public Module VB6

    ''' <summary>
    ''' The installed printers, each one a Printer that prints to it.
    ''' </summary>
    Public ReadOnly Property Printers As PrinterCollection
        Get
            Return New PrinterCollection
        End Get
    End Property

    Public Class PrinterCollection
        Implements IEnumerable(Of Printer)

        Private ReadOnly mLista As New List(Of Printer)

        Friend Sub New()
            For Each vNome As String In PrinterSettings.InstalledPrinters
                mLista.Add(New Printer(vNome))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mLista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal vIndice As Integer) As Printer
            Get
                Return mLista(vIndice)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Printer) Implements IEnumerable(Of Printer).GetEnumerator
            Return mLista.GetEnumerator
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return mLista.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' A page of a print job: positions are in the unit ScaleMode names (1 twips, 2 points,
    ''' 3 pixels, 5 inches, 6 millimetres, 7 centimetres) from the top left of the printable area.
    ''' Print writes at CurrentX, CurrentY and moves to the start of the next line; a line that
    ''' would pass the bottom of the page starts a new page.
    ''' </summary>
    Public Class Printer

        ' Um texto ou uma imagem da página, em pontos
        Private Class mItem
            Public Texto As String
            Public Fonte As Font
            Public Imagem As Image
            Public X, Y, Largura, Altura As Single
        End Class

        Private ReadOnly mPaginas As New List(Of List(Of mItem))
        Private ReadOnly mDeviceName As String
        Private mAlturaPagina As Single = -1
        Private mPosX, mPosY As Single   ' em pontos

        Public Property DocumentName As String = "document"
        Public Property ScaleMode As Integer = 1
        Public Property FontName As String = "Arial"
        Public Property FontSize As Single = 10
        Public Property FontBold As Boolean
        Public Property FontItalic As Boolean

        Public Sub New()
            Me.New(New PrinterSettings().PrinterName)
        End Sub

        Friend Sub New(ByVal vDeviceName As String)
            mDeviceName = vDeviceName
            mPaginas.Add(New List(Of mItem))
        End Sub

        Public ReadOnly Property DeviceName As String
            Get
                Return mDeviceName
            End Get
        End Property

        Public Property CurrentX As Single
            Get
                Return mPosX / mFunEscala()
            End Get
            Set(ByVal value As Single)
                mPosX = value * mFunEscala()
            End Set
        End Property

        Public Property CurrentY As Single
            Get
                Return mPosY / mFunEscala()
            End Get
            Set(ByVal value As Single)
                mPosY = value * mFunEscala()
            End Set
        End Property

        ''' <summary>
        ''' Writes the arguments at CurrentX, CurrentY, then goes to the start of the next line.
        ''' </summary>
        Public Sub Print(ByVal ParamArray vArgs() As Object)
            Dim vFonte As Font = mFunFonte()
            mSubEscreve(String.Concat(vArgs), vFonte)
            mPosY += vFonte.GetHeight(72)
            mPosX = 0
        End Sub

        ''' <summary>
        ''' Draws vImagem with its top left at x1, y1, width1 wide and height1 high; a size left out
        ''' is the image's own (pixels at its resolution).
        ''' </summary>
        Public Sub PaintPicture(ByVal vImagem As Image, ByVal x1 As Single, ByVal y1 As Single, _
                                Optional ByVal width1 As Object = Nothing, Optional ByVal height1 As Object = Nothing)
            Dim vItem As New mItem
            Dim vEscala As Single = mFunEscala()
            vItem.Imagem = CType(vImagem.Clone, Image)
            vItem.X = x1 * vEscala
            vItem.Y = y1 * vEscala
            ' Mono gives a new Bitmap no resolution; the screen's 96 dpi is what .NET gives it
            Dim vDpiX As Single = If(vImagem.HorizontalResolution > 0, vImagem.HorizontalResolution, 96)
            Dim vDpiY As Single = If(vImagem.VerticalResolution > 0, vImagem.VerticalResolution, 96)
            If width1 Is Nothing Then
                vItem.Largura = vImagem.Width / vDpiX * 72
            Else
                vItem.Largura = CSng(width1) * vEscala
            End If
            If height1 Is Nothing Then
                vItem.Altura = vImagem.Height / vDpiY * 72
            Else
                vItem.Altura = CSng(height1) * vEscala
            End If
            mPaginas(mPaginas.Count - 1).Add(vItem)
        End Sub

        ''' <summary>
        ''' Sends the pages to the printer and starts a new, empty job.
        ''' </summary>
        Public Sub EndDoc()
            Dim vPaginas As New List(Of List(Of mItem))(mPaginas)
            mPaginas.Clear()
            mPaginas.Add(New List(Of mItem))
            mPosX = 0
            mPosY = 0
            If vPaginas.TrueForAll(Function(p) p.Count = 0) Then Exit Sub

            Using vDoc As New PrintDocument
                Dim vInd As Integer = 0
                vDoc.DocumentName = DocumentName
                If mDeviceName <> "" Then vDoc.PrinterSettings.PrinterName = mDeviceName
                AddHandler vDoc.PrintPage, _
                    Sub(sender As Object, e As PrintPageEventArgs)
                        ' Em pontos: o Mono posiciona o texto em pontos qualquer que seja a unidade
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        ' Sem suavizar, como o StretchBlt do VB6: barras e QR ficam nítidos
                        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                        For Each vItem As mItem In vPaginas(vInd)
                            If vItem.Imagem IsNot Nothing Then
                                e.Graphics.DrawImage(vItem.Imagem, vItem.X, vItem.Y, vItem.Largura, vItem.Altura)
                            Else
                                e.Graphics.DrawString(vItem.Texto, vItem.Fonte, Brushes.Black, vItem.X, vItem.Y)
                            End If
                        Next
                        vInd += 1
                        e.HasMorePages = vInd < vPaginas.Count
                    End Sub
                vDoc.Print()
            End Using
        End Sub

        Private Sub mSubEscreve(ByVal vTexto As String, ByVal vFonte As Font)
            If mAlturaPagina < 0 Then
                Try
                    Dim vConf As New PrinterSettings
                    If mDeviceName <> "" Then vConf.PrinterName = mDeviceName
                    ' Mono gives no printable area; its page then starts at the paper's edge
                    mAlturaPagina = vConf.DefaultPageSettings.PrintableArea.Height * 0.72F
                    If mAlturaPagina <= 0 Then mAlturaPagina = vConf.DefaultPageSettings.PaperSize.Height * 0.72F
                Catch
                    mAlturaPagina = 0
                End Try
            End If
            If mAlturaPagina > 0 AndAlso mPaginas(mPaginas.Count - 1).Count > 0 _
               AndAlso mPosY + vFonte.GetHeight(72) > mAlturaPagina Then
                mPaginas.Add(New List(Of mItem))
                mPosY = 0
            End If
            If vTexto = "" Then Exit Sub
            Dim vItem As New mItem
            vItem.Texto = vTexto
            vItem.Fonte = vFonte
            vItem.X = mPosX
            vItem.Y = mPosY
            mPaginas(mPaginas.Count - 1).Add(vItem)
        End Sub

        Private Function mFunFonte() As Font
            Dim vEstilo As FontStyle = FontStyle.Regular
            If FontBold Then vEstilo = vEstilo Or FontStyle.Bold
            If FontItalic Then vEstilo = vEstilo Or FontStyle.Italic
            Return New Font(FontName, FontSize, vEstilo, GraphicsUnit.Point)
        End Function

        ' Pontos por unidade de ScaleMode
        Private Function mFunEscala() As Single
            Select Case ScaleMode
                Case 2 : Return 1
                Case 3 : Return 72.0F / 96
                Case 5 : Return 72
                Case 6 : Return 72 / 25.4F
                Case 7 : Return 720 / 25.4F
                Case Else : Return 1.0F / 20
            End Select
        End Function
    End Class

End Module
