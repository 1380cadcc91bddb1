' Stands in for BarcodeLib (Barcode, TYPE): only what the program calls, Barcode.Encode of
' Code 128 set C and Interleaved 2 of 5 drawn to an image, as BarcodeLib draws them.
Imports System.Drawing.Drawing2D

''' <summary>
''' The symbologies the callers ask for. UNSPECIFIED is 0, so "If vTipo <> Nothing" tells an
''' unset type from a set one.
''' </summary>
Public Enum TYPE
    UNSPECIFIED = 0
    Interleaved2of5 = 1
    CODE128C = 2
End Enum

Public Class Barcode

    ' Larguras (barra, espaço, barra, ...) dos símbolos 0 a 106 do Code 128 (106 = Stop)
    Private Shared ReadOnly mC128Padrao() As String = { _
        "212222", "222122", "222221", "121223", "121322", "131222", "122213", "122312", "132212", "221213", _
        "221312", "231212", "112232", "122132", "122231", "113222", "123122", "123221", "223211", "221132", _
        "221231", "213212", "223112", "312131", "311222", "321122", "321221", "312212", "322112", "322211", _
        "212123", "212321", "232121", "111323", "131123", "131321", "112313", "132113", "132311", "211313", _
        "231113", "231311", "112133", "112331", "132131", "113123", "113321", "133121", "313121", "211331", _
        "231131", "213113", "213311", "213131", "311123", "311321", "331121", "312113", "312311", "332111", _
        "314111", "221411", "431111", "111224", "111422", "121124", "121421", "141122", "141221", "112214", _
        "112412", "122114", "122411", "142112", "142211", "241211", "221114", "413111", "241112", "134111", _
        "111242", "121142", "121241", "114212", "124112", "124211", "411212", "421112", "421211", "212141", _
        "214121", "412121", "111143", "111341", "131141", "114113", "114311", "411113", "411311", "113141", _
        "114131", "311141", "411131", "211412", "211214", "211232", "2331112"}

    ' Barras largas (W) e estreitas (N) de cada dígito no Interleaved 2 of 5
    Private Shared ReadOnly mI25Padrao() As String = { _
        "NNWWN", "WNNNW", "NWNNW", "WWNNN", "NNWNW", "WNWNN", "NWWNN", "NNNWW", "WNNWN", "NWNWN"}

    ''' <summary>
    ''' Encodes vDados as vTipo and draws it on a vLargura x vAltura image filled with vCorFundo,
    ''' bars in vCorBarra. Every module gets the same whole number of pixels (vLargura divided by
    ''' the module count) and what is left over is split between both sides.
    ''' </summary>
    Public Function Encode(ByVal vTipo As TYPE, ByVal vDados As String, ByVal vCorBarra As Color, _
                           ByVal vCorFundo As Color, ByVal vLargura As Integer, ByVal vAltura As Integer) As Image
        Dim vModulos As String

        Select Case vTipo
            Case TYPE.CODE128C
                vModulos = mFunCode128C(vDados)
            Case TYPE.Interleaved2of5
                vModulos = mFunInterleaved2of5(vDados)
            Case Else
                Throw New Exception("EENCODE-1: Unsupported encoding type specified.")
        End Select

        Dim vLarBarra As Integer = vLargura \ vModulos.Length
        Dim vDesloc As Integer = (vLargura Mod vModulos.Length) \ 2
        If vLarBarra <= 0 Then
            Throw New Exception("EGENERATE_IMAGE-2: Image size specified not large enough to draw image. (Bar size determined to be less than 1 pixel)")
        End If

        Dim vBmp As New Bitmap(vLargura, vAltura)
        Using vGr As Graphics = Graphics.FromImage(vBmp), vFundo As New SolidBrush(vCorFundo), vBarra As New SolidBrush(vCorBarra)
            vGr.SmoothingMode = SmoothingMode.None
            vGr.FillRectangle(vFundo, 0, 0, vLargura, vAltura)
            For i As Integer = 0 To vModulos.Length - 1
                If vModulos.Chars(i) = "1"c Then
                    vGr.FillRectangle(vBarra, vDesloc + i * vLarBarra, 0, vLarBarra, vAltura)
                End If
            Next
        End Using
        Return vBmp
    End Function

    ' Code 128 set C: Start C, um símbolo por par de dígitos, dígito verificador (módulo 103) e Stop
    Private Shared Function mFunCode128C(ByVal vDados As String) As String
        If vDados = "" OrElse Not mFunSoDigitos(vDados) Then
            Throw New Exception("EC128-6: Only numeric values can be encoded with C128-C.")
        End If
        If vDados.Length Mod 2 = 1 Then vDados = "0" & vDados

        Dim vValores As New List(Of Integer)
        vValores.Add(105)
        For i As Integer = 0 To vDados.Length - 1 Step 2
            vValores.Add(CInt(vDados.Substring(i, 2)))
        Next
        Dim vSoma As Integer = vValores(0)
        For i As Integer = 1 To vValores.Count - 1
            vSoma += vValores(i) * i
        Next
        vValores.Add(vSoma Mod 103)
        vValores.Add(106)

        Dim vRet As New Text.StringBuilder
        For Each vValor As Integer In vValores
            Dim vPadrao As String = mC128Padrao(vValor)
            For k As Integer = 0 To vPadrao.Length - 1
                vRet.Append(If(k Mod 2 = 0, "1"c, "0"c), CInt(vPadrao.Substring(k, 1)))
            Next
        Next
        Return vRet.ToString
    End Function

    ' Interleaved 2 of 5: pares de dígitos, o primeiro nas barras e o segundo nos espaços;
    ' estreito = 1 módulo, largo = 2 módulos; Start 1010, Stop 1101
    Private Shared Function mFunInterleaved2of5(ByVal vDados As String) As String
        If vDados.Length Mod 2 <> 0 Then Throw New Exception("EI25-1: Data length invalid.")
        If Not mFunSoDigitos(vDados) Then Throw New Exception("EI25-2: Numeric Data Only")

        Dim vRet As New Text.StringBuilder("1010")
        For i As Integer = 0 To vDados.Length - 1 Step 2
            Dim vBarras As String = mI25Padrao(CInt(vDados.Substring(i, 1)))
            Dim vEspacos As String = mI25Padrao(CInt(vDados.Substring(i + 1, 1)))
            For k As Integer = 0 To 4
                vRet.Append("1"c, If(vBarras.Chars(k) = "W"c, 2, 1))
                vRet.Append("0"c, If(vEspacos.Chars(k) = "W"c, 2, 1))
            Next
        Next
        vRet.Append("1101")
        Return vRet.ToString
    End Function

    Private Shared Function mFunSoDigitos(ByVal vDados As String) As Boolean
        For Each c As Char In vDados
            If c < "0"c OrElse c > "9"c Then Return False
        Next
        Return True
    End Function

End Class
