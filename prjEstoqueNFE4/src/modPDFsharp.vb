Option Explicit On
Imports System.Runtime.CompilerServices
Imports PdfSharp.Drawing

' The report PDF code was written for PDFsharp's GDI+ build; these bridge it to the served
' PDFsharp 6. Its fonts come from NorreRen.FontesPDF.

''' <summary>
''' The font styles of the GDI+ build: PDFsharp 6 names this enum XFontStyleEx.
''' </summary>
Friend Enum XFontStyle
   Regular = XFontStyleEx.Regular
   Bold = XFontStyleEx.Bold
   Italic = XFontStyleEx.Italic
   BoldItalic = XFontStyleEx.BoldItalic
   Underline = XFontStyleEx.Underline
   Strikeout = XFontStyleEx.Strikeout
End Enum

Friend Module modPDFsharp

   ''' <summary>
   ''' Draws a System.Drawing image (a barcode, a picture) into vRect, as the GDI+ build did.
   ''' </summary>
   <Extension()>
   Friend Sub DrawImage(ByVal e As XGraphics, ByVal vImagem As Image, ByVal vRect As XRect)
      Dim vStream As New IO.MemoryStream
      vImagem.Save(vStream, Imaging.ImageFormat.Png)
      vStream.Position = 0
      Dim vXImg As XImage = XImage.FromStream(vStream)
      ' Not smoothed when scaled, so barcode bars keep sharp edges.
      vXImg.Interpolate = False
      e.DrawImage(vXImg, vRect)
   End Sub

   <Extension()>
   Friend Sub DrawImage(ByVal e As XGraphics, ByVal vImagem As Image, ByVal vRect As Rectangle)
      e.DrawImage(vImagem, New XRect(vRect.X, vRect.Y, vRect.Width, vRect.Height))
   End Sub

End Module
