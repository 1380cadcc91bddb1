Option Explicit On
Imports System.Runtime.CompilerServices
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

' The PDF code was written for PDFsharp's GDI+ build; these bridge it to the served PDFsharp 6.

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
    ''' Draws a System.Drawing image (a barcode, a logo) into vRect, as the GDI+ build's
    ''' DrawImage(Image, XRect) did.
    ''' </summary>
    <Extension()>
    Friend Sub DrawImage(ByVal e As XGraphics, ByVal vImagem As Image, ByVal vRect As XRect)
        e.DrawImage(gFunXImage(vImagem), vRect)
    End Sub

    ''' <summary>
    ''' The image as an XImage (PNG inside, so bars keep their exact pixels); not smoothed when
    ''' scaled, so barcode bars keep sharp edges.
    ''' </summary>
    Friend Function gFunXImage(ByVal vImagem As Image) As XImage
        Dim vStream As New IO.MemoryStream
        vImagem.Save(vStream, Imaging.ImageFormat.Png)
        vStream.Position = 0
        gFunXImage = XImage.FromStream(vStream)
        gFunXImage.Interpolate = False
    End Function

End Module

''' <summary>
''' Fonts for PDFsharp 6 on Linux, from Debian's fonts-liberation, which are metric-compatible with
''' the Windows fonts the layouts name: Arial and the other sans fonts to Liberation Sans, Arial
''' Narrow to Liberation Sans Narrow, Times New Roman to Liberation Serif, Courier New to Liberation
''' Mono. A family not known here is drawn with Liberation Sans.
''' </summary>
Public Class FontesPDF
    Implements IFontResolver

    Private Const mPastaFontes As String = "/usr/share/fonts/truetype/liberation/"

    ''' <summary>
    ''' Sets the resolver once, before the first PDF is drawn; later calls keep it.
    ''' </summary>
    Public Shared Sub gSubIniciaFontesPDF()
        If GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New FontesPDF
        End If
    End Sub

    Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Dim vFace As String
        Select Case LCase(Trim(familyName))
            Case "times new roman", "times", "georgia", "cambria", "liberation serif"
                vFace = "LiberationSerif"
            Case "courier new", "courier", "lucida console", "consolas", "liberation mono"
                vFace = "LiberationMono"
            Case "arial narrow", "liberation sans narrow"
                vFace = "LiberationSansNarrow"
            Case Else
                vFace = "LiberationSans"
        End Select
        If bold And italic Then
            vFace &= "-BoldItalic"
        ElseIf bold Then
            vFace &= "-Bold"
        ElseIf italic Then
            vFace &= "-Italic"
        Else
            vFace &= "-Regular"
        End If
        Return New FontResolverInfo(vFace)
    End Function

    Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
        Return IO.File.ReadAllBytes(mPastaFontes & faceName & ".ttf")
    End Function

End Class
