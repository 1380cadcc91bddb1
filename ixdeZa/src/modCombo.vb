Public Module modCombo

    ' Valor de uma coluna lida do banco: o padrão quando vem nulo, texto sem os brancos à direita
    Public Function gFunMostra(ByVal vValor As Object, ByVal vDefault As Object) As Object
        If VarType(vValor) = vbNull Or vValor Is Nothing Then
            gFunMostra = vDefault
        ElseIf VarType(vValor) = vbString Then
            gFunMostra = RTrim(vValor)
        Else
            gFunMostra = vValor
        End If
    End Function

    ' Devolve a parte de vTexto até o delimitador e a retira de vTexto (sem delimitador devolve tudo)
    Public Function gFunPegaPalDelimitado(ByRef vTexto As String, ByVal vDelimitador As String) As String
        Dim vPos As Integer
        vPos = InStr(vTexto, vDelimitador)
        If vPos = 0 Then
            gFunPegaPalDelimitado = vTexto
            vTexto = ""
        Else
            gFunPegaPalDelimitado = Mid(vTexto, 1, vPos - 1)
            vTexto = Mid(vTexto, vPos + Len(vDelimitador))
        End If
    End Function

    ' Dobra as aspas simples para usar o texto dentro de um literal SQL
    Public Function gFunTrataAspa(ByVal vPalavra As String) As String
        gFunTrataAspa = Replace(vPalavra, "'", "''")
    End Function

    ' Texto em maiúsculas e sem acentos, para comparar o digitado com o valor do banco
    Public Function gFunACASE(ByVal vPalavra As String) As String
        Dim vComAcento As String = "ÁÀÂÃÄÉÈÊËÍÌÎÏÓÒÔÕÖÚÙÛÜÇÑ"
        Dim vSemAcento As String = "AAAAAEEEEIIIIOOOOOUUUUCN"
        Dim vCont As Integer
        gFunACASE = UCase(vPalavra)
        For vCont = 1 To Len(vComAcento)
            gFunACASE = Replace(gFunACASE, Mid(vComAcento, vCont, 1), Mid(vSemAcento, vCont, 1))
        Next
    End Function

End Module
