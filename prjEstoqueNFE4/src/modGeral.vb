Option Strict Off
Option Explicit On

''' <summary>
''' General helpers the forms and the printing modules call: open-form tests, centring, combo
''' selection, numbers (value, rounding, decimals, text for Val, words), masks and check digits.
''' </summary>
Module modGeral

    ' VB6 VarType values that VB.NET lacks as constants (VariantType.Char and VariantType.Error).
    Public Const vbChar As Integer = VariantType.Char
    Public Const vbError As Integer = VariantType.Error

    ''' <summary>True when a form of that name (any case) is open.</summary>
    Public Function gFunIsLoad(ByVal vNomForm As String) As Boolean
        For Each vForm As Form In My.Application.OpenForms
            If String.Compare(vForm.Name, vNomForm, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>True when a form of that name (any case) is open and visible.</summary>
    Public Function gFunIsShow(ByVal vNomForm As String) As Boolean
        For Each vForm As Form In My.Application.OpenForms
            If String.Compare(vForm.Name, vNomForm, True) = 0 AndAlso vForm.Visible Then Return True
        Next
        Return False
    End Function

    Public Sub gSubCenterForm(ByVal vForm As Form)
        Dim vArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        vForm.StartPosition = FormStartPosition.Manual
        vForm.Left = vArea.Left + (vArea.Width - vForm.Width) \ 2
        vForm.Top = vArea.Top + (vArea.Height - vForm.Height) \ 2
    End Sub

    ''' <summary>
    ''' Selects the item whose value (ValueMember of the bound list, e.g. ListItem.Codigo; the
    ''' position for an unbound list) equals vValor; without one, the first item.
    ''' </summary>
    Public Sub gSubPreencheCombo(ByVal vCombo As ComboBox, ByVal vValor As Object)
        Dim i As Integer
        Dim vItem As Object

        For i = 0 To vCombo.Items.Count - 1
            If vCombo.DataSource IsNot Nothing And vCombo.ValueMember <> "" Then
                vItem = vCombo.Items(i)
                vItem = System.ComponentModel.TypeDescriptor.GetProperties(vItem)(vCombo.ValueMember).GetValue(vItem)
            Else
                vItem = i
            End If
            If IsNumeric(vItem) And IsNumeric(vValor) Then
                If Val(vItem) = Val(vValor) Then vCombo.SelectedIndex = i : Exit Sub
            ElseIf Trim(vItem & "") = Trim(vValor & "") Then
                vCombo.SelectedIndex = i : Exit Sub
            End If
        Next
        If vCombo.Items.Count > 0 Then vCombo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A value as text that Val reads: numbers with "." as decimal separator, typed text with a
    ''' decimal comma converted ("1.234,56" gives "1234.56"); other text as it is.
    ''' </summary>
    Public Function mFunStr(ByVal vValor As Object) As String
        If vValor Is Nothing OrElse IsDBNull(vValor) Then Return ""
        If TypeOf vValor Is String Then
            If InStr(vValor, ",") > 0 And IsNumeric(vValor) Then Return Replace(Replace(vValor, ".", ""), ",", ".")
            Return vValor
        End If
        If IsNumeric(vValor) And Not TypeOf vValor Is Boolean Then Return Trim(Str(vValor))
        Return CStr(vValor)
    End Function

    ''' <summary>The number in a value or typed text ("1,65" gives 1.65); 0 when there is none.</summary>
    Public Function gFunVal(ByVal vValor As Object) As Decimal
        Return CDec(Val(mFunStr(vValor)))
    End Function

    Public Function gFunArredonda(ByVal vValor As Object, ByVal vCasas As Object) As Decimal
        Return Math.Round(CDec(Val(mFunStr(vValor))), CInt(Val(vCasas)), MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>True when the text is made of digits only.</summary>
    Public Function gFunIsNumeric(ByVal vTexto As String) As Boolean
        If Len(vTexto & "") = 0 Then Return False
        For Each c As Char In vTexto
            If c < "0"c Or c > "9"c Then Return False
        Next
        Return True
    End Function

    Public Function gFunCheckDec(ByVal vValor As Object, ByVal vMaxDec As Integer, ByVal vMinDec As Integer) As Integer
        Return NorreRen.modGL.gFunCheckDec(vValor, vMaxDec, vMinDec)
    End Function

    Public Function gFunFormataCGCCPF(ByVal vDoc As Object) As String
        Return NorreRen.modGL.gFunFormataCGCCPF(vDoc)
    End Function

    ''' <summary>
    ''' Fills a mask whose placeholders are "@", "0", "#" and "9" with the characters of vValor from
    ''' the right, as VB6 Format does with "@": ("12345678", "@@@@@-@@@") gives "12345-678". A
    ''' short value leaves "@" as blanks and "0" as zeros; a long one keeps its extra characters
    ''' in front.
    ''' </summary>
    Public Function gFunFormataMASK(ByVal vValor As String, ByVal vMascara As String) As String
        Dim vRet As String = ""
        Dim vPos As Integer = Len(vValor & "")
        Dim i As Integer
        Dim c As String

        For i = Len(vMascara) To 1 Step -1
            c = Mid(vMascara, i, 1)
            If InStr("@0#9", c) > 0 Then
                If vPos > 0 Then
                    vRet = Mid(vValor, vPos, 1) & vRet
                    vPos = vPos - 1
                ElseIf c = "@" Then
                    vRet = " " & vRet
                ElseIf c = "0" Then
                    vRet = "0" & vRet
                End If
            Else
                vRet = c & vRet
            End If
        Next
        If vPos > 0 Then vRet = Mid(vValor, 1, vPos) & vRet
        Return vRet
    End Function

    ''' <summary>
    ''' Check digit modulo 10 of the digits of vTexto (weights 2 and 1 from the right, digits of
    ''' each product added): "12345" gives "5".
    ''' </summary>
    Public Function gFunDigVerMod10(ByVal vTexto As String) As String
        Dim vNum As String = gFunRetornaNumero(vTexto)
        Dim vSoma As Integer = 0
        Dim vPeso As Integer = 2
        Dim vProd As Integer
        Dim i As Integer

        For i = Len(vNum) To 1 Step -1
            vProd = Val(Mid(vNum, i, 1)) * vPeso
            vSoma = vSoma + (vProd \ 10) + (vProd Mod 10)
            vPeso = IIf(vPeso = 2, 1, 2)
        Next
        Return CStr((10 - (vSoma Mod 10)) Mod 10)
    End Function

    ''' <summary>
    ''' A money value in Portuguese words: "1234,56" gives "mil duzentos e trinta e quatro reais e
    ''' cinquenta e seis centavos".
    ''' </summary>
    Public Function gFunExtenso(ByVal vValor As String) As String
        Dim vNum As Decimal = Math.Abs(Math.Round(gFunVal(vValor), 2))
        Dim vInteiro As Decimal = Math.Truncate(vNum)
        Dim vCentavos As Integer = CInt((vNum - vInteiro) * 100)
        Dim vRet As String = ""
        Dim vGrupo(4) As Integer
        Dim vSing() As String = {"", "mil", "milhão", "bilhão", "trilhão"}
        Dim vPlur() As String = {"", "mil", "milhões", "bilhões", "trilhões"}
        Dim i As Integer
        Dim vParte As String

        For i = 0 To 4
            vGrupo(i) = CInt(vInteiro Mod 1000)
            vInteiro = Math.Truncate(vInteiro / 1000)
        Next
        For i = 4 To 0 Step -1
            If vGrupo(i) > 0 Then
                If i = 1 And vGrupo(i) = 1 Then
                    vParte = "mil"
                Else
                    vParte = mFunExtenso999(vGrupo(i))
                    If i > 0 Then vParte = vParte & " " & IIf(vGrupo(i) = 1, vSing(i), vPlur(i))
                End If
                If vRet <> "" Then vRet = vRet & IIf(vGrupo(i) < 100 Or vGrupo(i) Mod 100 = 0, " e ", " ")
                vRet = vRet & vParte
            End If
        Next
        If vRet <> "" Then
            If vGrupo(0) = 0 And vGrupo(1) = 0 And (vGrupo(2) + vGrupo(3) + vGrupo(4)) > 0 Then vRet = vRet & " de"
            vRet = vRet & IIf(Math.Truncate(vNum) = 1, " real", " reais")
        End If
        If vCentavos > 0 Then
            If vRet <> "" Then vRet = vRet & " e "
            vRet = vRet & mFunExtenso999(vCentavos) & IIf(vCentavos = 1, " centavo", " centavos")
        End If
        If vRet = "" Then vRet = "zero real"
        Return vRet
    End Function

    Private Function mFunExtenso999(ByVal vNum As Integer) As String
        Dim vUni() As String = {"", "um", "dois", "três", "quatro", "cinco", "seis", "sete", "oito", "nove", "dez", "onze", "doze", "treze", "quatorze", "quinze", "dezesseis", "dezessete", "dezoito", "dezenove"}
        Dim vDez() As String = {"", "", "vinte", "trinta", "quarenta", "cinquenta", "sessenta", "setenta", "oitenta", "noventa"}
        Dim vCen() As String = {"", "cento", "duzentos", "trezentos", "quatrocentos", "quinhentos", "seiscentos", "setecentos", "oitocentos", "novecentos"}
        Dim vRet As String = ""

        If vNum = 100 Then Return "cem"
        If vNum >= 100 Then vRet = vCen(vNum \ 100)
        vNum = vNum Mod 100
        If vNum > 0 Then
            If vRet <> "" Then vRet = vRet & " e "
            If vNum < 20 Then
                vRet = vRet & vUni(vNum)
            Else
                vRet = vRet & vDez(vNum \ 10)
                If vNum Mod 10 > 0 Then vRet = vRet & " e " & vUni(vNum Mod 10)
            End If
        End If
        Return vRet
    End Function

End Module
