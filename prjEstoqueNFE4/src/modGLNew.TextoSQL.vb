Option Strict Off
Option Explicit On

''' <summary>
''' Members of modGLNew that its callers name (modGLNew.X and unqualified): the string helpers,
''' which point at the library's copies (NorreRen.modDB, NorreRen.modGL), the grid helpers, the
''' check-digit routines of gFunCheckIE and the clipboard functions of gFunConvertRTF2HTML.
''' </summary>
Partial Module modGLNew

    Public Function gFunTrataAspa(ByVal vPalavra As String) As String
        Return NorreRen.modDB.gFunTrataAspa(vPalavra)
    End Function

    Public Function gFunInsertUpdate2(ByVal vsTexto As String, ByVal vUpdate As Integer) As String
        Return NorreRen.modDB.gFunInsertUpdate2(vsTexto, vUpdate)
    End Function

    ''' <summary>
    ''' Same contract as gFunInsertUpdate2, with the pairs ended by ";" only ("A = 1 ;B = 'x' ;").
    ''' A ";" inside a quoted value does not end the pair.
    ''' </summary>
    Public Function gFunInsertUpdate(ByVal vsTexto As String, ByVal vUpdate As Integer) As String
        Dim vAux As New System.Text.StringBuilder
        Dim vAspa As Boolean = False

        For Each c As Char In vsTexto & ""
            If c = "'"c Then vAspa = Not vAspa
            vAux.Append(c)
            If c = ";"c And Not vAspa Then vAux.Append(vbNullChar)
        Next
        Return gFunInsertUpdate2(vAux.ToString, vUpdate)
    End Function

    Public Function gFunPegaPalDelimitado(ByRef vTexto As String, ByVal vDelim As String) As String
        Return NorreRen.modGL.gFunPegaPalDelimitado(vTexto, vDelim)
    End Function

    Public Function gFunStrSubstitui(ByVal vTexto As Object, ByVal vDe As String, ByVal vPara As String) As String
        Return NorreRen.modGL.gFunStrSubstitui(vTexto, vDe, vPara)
    End Function

    Public Function gFunRetornaNumero(ByVal vTexto As Object) As String
        Return NorreRen.modGL.gFunRetornaNumero(vTexto)
    End Function

    ''' <summary>
    ''' Spreads vWidth over the visible columns of the grid in proportion to their present widths
    ''' (the column definitions give relative widths, e.g. "Cod;A;2;Descrição;A;25").
    ''' </summary>
    Public Sub gSubResizeSpread(ByVal vGrid As DataGridView, ByVal vWidth As Integer)
        Dim vSoma As Integer = 0
        Dim vCol As DataGridViewColumn

        If vGrid.RowHeadersVisible Then vWidth = vWidth - vGrid.RowHeadersWidth
        vWidth = vWidth - 2
        For Each vCol In vGrid.Columns
            If vCol.Visible Then vSoma = vSoma + vCol.Width
        Next
        If vSoma <= 0 Or vWidth <= 0 Then Exit Sub

        For Each vCol In vGrid.Columns
            If vCol.Visible Then vCol.Width = Math.Max(vCol.MinimumWidth, Int(vCol.Width * vWidth / vSoma))
        Next
    End Sub

    Public Sub gSubSelText(ByVal vText As Object)
        vText.SelectionStart = 0
        vText.SelectionLength = Len(vText.Text)
    End Sub

    '=========================================
    ' Rotinas de dígito das Inscrições Estaduais (gFunCheckIE).
    ' vPeso traz um peso por posição do número: "0" não entra na soma, "X" = 10 e "Y" = 11.
    '=========================================
    Private Function mFunPesoIE(ByVal vPeso As String, ByVal vPos As Integer) As Integer
        Select Case Mid(vPeso, vPos, 1)
            Case "X" : Return 10
            Case "Y" : Return 11
            Case Else : Return Val(Mid(vPeso, vPos, 1))
        End Select
    End Function

    Private Function mFunSomaIE(ByVal vInsc As String, ByVal vPeso As String) As Integer
        Dim i As Integer
        Dim vSoma As Integer = 0
        For i = 1 To Len(vPeso)
            vSoma = vSoma + Val(Mid(vInsc, i, 1)) * mFunPesoIE(vPeso, i)
        Next
        Return vSoma
    End Function

    ''' <summary>
    ''' The digit at position vNumDig is the units digit of the weighted sum's remainder by
    ''' vPosDig (SP: remainder by 11, 10 gives 0; RR: remainder by 9).
    ''' </summary>
    Public Function IE_Rotina_D(ByRef vInscTmp As String, ByRef vPeso As String, ByRef vPosDig As Integer, ByRef vNumDig As Integer) As Boolean
        Dim vDig As Integer = (mFunSomaIE(vInscTmp, vPeso) Mod vPosDig) Mod 10
        Return vDig = Val(Mid(vInscTmp, vNumDig, 1))
    End Function

    ''' <summary>
    ''' The digit at position vMulti is vPosDig (the modulus, 11 or 10) minus the remainder of
    ''' (vNumDig + weighted sum) by vPosDig; a result of 10 gives 0 and 11 gives vAux (AP, PE, RO).
    ''' </summary>
    Public Function IE_Rotina_E(ByRef vInscTmp As String, ByRef vPeso As String, ByRef vNumDig As Integer, ByRef vAux As Integer, ByRef vPosDig As Integer, ByRef vMulti As Integer) As Boolean
        Dim vDig As Integer = vPosDig - ((vNumDig + mFunSomaIE(vInscTmp, vPeso)) Mod vPosDig)
        If vDig = 11 Then
            vDig = vAux
        ElseIf vDig >= 10 Then
            vDig = 0
        End If
        Return vDig = Val(Mid(vInscTmp, vMulti, 1))
    End Function

    ''' <summary>
    ''' RN and AL: the digit at position vMulti is (weighted sum * 10) modulo vPosDig, 10 giving 0.
    ''' </summary>
    Public Function IE_Rotina_BD(ByRef vInscTmp As String, ByRef vPeso As String, ByRef vPosDig As Integer, ByRef vMulti As Integer) As Boolean
        Dim vDig As Integer = (mFunSomaIE(vInscTmp, vPeso) * 10) Mod vPosDig
        If vDig = 10 Then vDig = 0
        Return vDig = Val(Mid(vInscTmp, vMulti, 1))
    End Function

    ''' <summary>
    ''' PE (9 digits): two modulo-11 digits, the 8th over the first 7 digits (weights 8 to 2) and
    ''' the 9th over the first 8 (weights 9 to 2); a remainder of 0 or 1 gives 0.
    ''' </summary>
    Public Function IE_Rotina_PE(ByRef vInscTmp As String) As Boolean
        Return IE_Rotina_E(vInscTmp, "8765432", 0, 0, 11, 8) AndAlso IE_Rotina_E(vInscTmp, "98765432", 0, 0, 11, 9)
    End Function

    '=========================================
    ' Área de transferência (user32 OpenClipboard/GetClipboardData/CloseClipboard), sobre o
    ' Clipboard do Windows Forms.
    '=========================================
    Public Function OpenClipboard(ByVal hWnd As IntPtr) As Boolean
        Try
            Return Clipboard.GetDataObject() IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The handle of the clipboard data in vFormat (CF_ENHMETAFILE: the metafile's handle);
    ''' IntPtr.Zero when the clipboard has none.
    ''' </summary>
    Public Function GetClipboardData(ByVal vFormat As Integer) As IntPtr
        Try
            If vFormat = CF_ENHMETAFILE Then
                Dim vMeta As System.Drawing.Imaging.Metafile = TryCast(Clipboard.GetData(DataFormats.EnhancedMetafile), System.Drawing.Imaging.Metafile)
                If vMeta IsNot Nothing Then Return vMeta.GetHenhmetafile()
            End If
        Catch ex As Exception
        End Try
        Return IntPtr.Zero
    End Function

    Public Function CloseClipboard() As Boolean
        Return True
    End Function

End Module
