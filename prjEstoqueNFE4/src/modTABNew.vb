Option Strict Off
Option Explicit On

''' <summary>
''' Helpers of the registration screens: values of masked fields, the CGC/CPF mask that follows
''' what is typed, and the CPF and CNPJ check digits.
''' </summary>
Module modTABNew

    Private Const mcMascaraCNPJ As String = "99\.999\.999/9999-99"
    ' One position more than a CPF, so a 12th digit can be typed and the field becomes a CNPJ.
    Private Const mcMascaraCPF As String = "999\.999\.999-999"

    ''' <summary>The text of a masked field without its literals and prompts ("12.345-6" gives "123456").</summary>
    Public Function gFunGetValor_masked(ByVal vControle As Object) As String
        If TypeOf vControle Is MaskedTextBox Then
            Dim vProvider As System.ComponentModel.MaskedTextProvider = CType(vControle, MaskedTextBox).MaskedTextProvider
            If vProvider IsNot Nothing Then Return vProvider.ToString(False, False)
        End If
        Return vControle.Text & ""
    End Function

    ''' <summary>
    ''' Puts vValor in a masked field; with vFlaCGCCPF the mask first becomes the CPF or the CNPJ
    ''' one, by the number of digits of vValor.
    ''' </summary>
    Public Sub gSubSetValor_masked(ByVal vControle As Object, ByVal vValor As Object, ByVal vFlaCGCCPF As Boolean)
        Dim vTexto As String = Trim(IIf(IsDBNull(vValor), "", vValor) & "")

        If vFlaCGCCPF And TypeOf vControle Is MaskedTextBox Then
            Dim vNum As String = gFunRetornaNumero(vTexto)
            vControle.Mask = IIf(Len(vNum) > 0 And Len(vNum) <= 11, mcMascaraCPF, mcMascaraCNPJ)
            vTexto = vNum
        End If
        vControle.Text = vTexto
    End Sub

    ''' <summary>
    ''' Called while a CGC/CPF is typed: up to 11 digits the field has the CPF mask, from 12 the
    ''' CNPJ mask; the digits and the cursor stay where they were.
    ''' </summary>
    Public Sub gSubFormataCGCCPFDinamicoGen(ByVal vControle As Object)
        If Not TypeOf vControle Is MaskedTextBox Then Exit Sub

        Dim vNum As String = gFunRetornaNumero(gFunGetValor_masked(vControle))
        Dim vMascara As String = IIf(Len(vNum) > 11, mcMascaraCNPJ, mcMascaraCPF)

        If vControle.Mask <> vMascara Then
            vControle.Mask = vMascara
            vControle.Text = vNum
            vControle.SelectionStart = vControle.MaskedTextProvider.LastAssignedPosition + 1
            vControle.SelectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' True when the two check digits of the CPF are right (fewer than 11 digits are taken with
    ''' zeros in front). vFlaMsg &lt;&gt; 0 also tells the user when it is not.
    ''' </summary>
    Public Function gFunCheckCPF(ByVal vCPF As String, Optional ByVal vFlaMsg As Integer = 0) As Boolean
        Dim vNum As String = gFunRetornaNumero(vCPF)
        Dim vOK As Boolean = False

        If Len(vNum) > 0 And Len(vNum) <= 11 Then
            vNum = Right(New String("0"c, 11) & vNum, 11)
            vOK = mFunDigMod11(vNum, 9, 10) = Val(Mid(vNum, 10, 1)) And mFunDigMod11(vNum, 10, 11) = Val(Mid(vNum, 11, 1))
        End If
        If Not vOK And vFlaMsg <> 0 Then MsgBox("CPF inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
        Return vOK
    End Function

    ''' <summary>
    ''' True when the two check digits of the CNPJ are right (fewer than 14 digits are taken with
    ''' zeros in front). vFlaMsg &lt;&gt; 0 also tells the user when it is not.
    ''' </summary>
    Public Function gFunCheckCGCext(ByVal vCGC As String, Optional ByVal vFlaMsg As Integer = 0) As Boolean
        Dim vNum As String = gFunRetornaNumero(vCGC)
        Dim vOK As Boolean = False

        If Len(vNum) > 0 And Len(vNum) <= 14 Then
            vNum = Right(New String("0"c, 14) & vNum, 14)
            vOK = mFunDigMod11(vNum, 12, 9) = Val(Mid(vNum, 13, 1)) And mFunDigMod11(vNum, 13, 9) = Val(Mid(vNum, 14, 1))
        End If
        If Not vOK And vFlaMsg <> 0 Then MsgBox("CGC inválido!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gcsTitSistema)
        Return vOK
    End Function

    ''' <summary>
    ''' Modulo-11 digit of the first vQtd digits, weights 2, 3, … from the right up to vPesoMax and
    ''' then from 2 again (CPF: no restart; CNPJ: 9); a remainder below 2 gives 0.
    ''' </summary>
    Private Function mFunDigMod11(ByVal vNum As String, ByVal vQtd As Integer, ByVal vPesoMax As Integer) As Integer
        Dim vSoma As Integer = 0
        Dim vPeso As Integer = 2
        Dim i As Integer

        For i = vQtd To 1 Step -1
            vSoma = vSoma + Val(Mid(vNum, i, 1)) * vPeso
            vPeso = IIf(vPeso = vPesoMax, 2, vPeso + 1)
        Next
        If vSoma Mod 11 < 2 Then Return 0
        Return 11 - (vSoma Mod 11)
    End Function

End Module
