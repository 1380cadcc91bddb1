' Validates a Brazilian state registration number (Inscrição Estadual) against the rules of the
' state given by its two-letter code, reporting the reason for a rejection through a ByRef
' message. gFunCheckIE first accepts exempt or empty numbers, then rejects unknown states, and
' then picks a rule from the state code and from how many characters gFunRetornaNumero returns for
' the input. Each rule is a weight string, a position and a count, passed to one of the
' IE_Rotina_* routines; some states need two routines in a row to succeed. IE_Rotina_A, defined
' here, computes a digit by summing the digits of weighted products and compares it with one digit
' of the number. Numbers whose length fits no rule for their state are rejected with the expected
' format in the message.
Option Strict Off
Option Explicit On

Imports NorreRen.TPCNTiposBasicos
Imports NorreRen.ModConsStatusServ
Imports NorreRen.ModWS
Imports NorreRen.ModEnvLoteNFe
Imports NorreRen.ModEnvNFe
Imports NorreRen.ModIdeNFe200
Imports NorreRen.TPCTNFe
Imports NorreRen.ModCancNFe
Imports NorreRen.ModInutNFe
Imports NorreRen.ModEnvLoteEvento
Imports NorreRen.ModConfigNFe200
Imports NorreRen.ModDownloadNFe
Imports NorreRen.ModConsReciNFe
Imports NorreRen.ModProtNFe201
Imports NorreRen.ModEventosNFe
Imports NorreRen.ModConsCadastroContribuinte
Imports NorreRen.ModCCe
Imports NorreRen
Imports NorreRen.ModNFCeAutorizacao
Partial Module modGLNew

    ''' <summary>
    ''' Same value as the Windows clipboard format identifier for enhanced metafiles.
    ''' </summary>
    Public Const CF_ENHMETAFILE As Integer = 14

    ''' <summary>
    ''' Returns True when vINSC is acceptable for state vUF. vMSG is written only on rejection, so a
    ''' caller reusing the variable must clear it before calling, because a success leaves the old
    ''' text in place.
    ''' </summary>
    Public Function gFunCheckIE(ByVal vUF As String, ByVal vINSC As String, ByRef vMSG As String) As Boolean

        ' Default result, so any path that exits without setting a value reports the number as
        ' invalid.
        gFunCheckIE = False

        ' An empty number, ISENTO or ISENTA (any case, trimmed), or foreign state EX is accepted
        ' before the state is checked. As a result, an exempt number with an empty state still
        ' passes.
        If Trim(vINSC) = "" Or Trim(UCase(vINSC)) = "ISENTO" Or Trim(UCase(vINSC)) = "ISENTA" Or Trim(UCase(vUF)) = "EX" Then
            gFunCheckIE = True
            Exit Function
        End If

        ' Reached only with a non-exempt number, so a missing state is an error here.
        If Trim(vUF) = "" Then
            gFunCheckIE = False
            vMSG = "Estado não preenchido"
            Exit Function
        End If

        ' This comparison neither trims nor uppercases, unlike the tests above, so vUF must
        ' already be exactly two uppercase letters for a known state to pass.
        If Not (vUF = "AC" Or vUF = "AL" Or vUF = "AP" Or vUF = "AM" Or vUF = "BA" Or vUF = "CE" Or vUF = "DF" Or
                vUF = "ES" Or vUF = "GO" Or vUF = "MA" Or vUF = "MT" Or vUF = "MS" Or vUF = "MG" Or vUF = "PA" Or
                vUF = "PB" Or vUF = "PR" Or vUF = "PE" Or vUF = "PI" Or vUF = "RJ" Or vUF = "RN" Or vUF = "RS" Or
                vUF = "RO" Or vUF = "RR" Or vUF = "SC" Or vUF = "SP" Or vUF = "SE" Or vUF = "TO") Then

            gFunCheckIE = False
            vMSG = "Estado não cadastrado"
            Exit Function

        End If

        ' Every length test and range comparison below works on this returned value. The raw vINSC
        ' is used only for the SP prefix test.
        Dim vNum As String = gFunRetornaNumero(vINSC)
        If vUF = "SP" Then
            ' SP only accepts a 12-character value. Any other length is rejected with the size
            ' message below, not with the format mask.
            If Len(vNum) = 12 Then
                ' The first character of the raw input, not of vNum, decides the SP variant. A
                ' leading P gets only the first routine call, and any other start needs both calls
                ' to succeed.
                If Mid(vINSC, 1, 1) <> "P" Then
                    Dim vPESO As String
                    Dim vNUMDIG As Integer
                    Dim vPOSDIG As Integer

                    ' First SP pass with position 11 and count 9. The second pass, with count 12,
                    ' runs only if this one succeeds.
                    vPESO = "1345678X"
                    vNUMDIG = 9
                    vPOSDIG = 11

                    If Not IE_Rotina_D(vNum, vPESO, vPOSDIG, vNUMDIG) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    ' Second SP pass over the full 12 characters, using a longer weight string
                    ' with the same position.
                    vPESO = "32X98765432"
                    vNUMDIG = 12
                    vPOSDIG = 11

                    If Not IE_Rotina_D(vNum, vPESO, vPOSDIG, vNUMDIG) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True
                Else

                    Dim vPESO As String
                    Dim vNUMDIG As Integer
                    Dim vPOSDIG As Integer

                    ' Same weights, position and count as the first pass of the plain SP branch,
                    ' but here it is the only check made.
                    vPESO = "1345678X"
                    vNUMDIG = 9
                    vPOSDIG = 11

                    If Not IE_Rotina_D(vNum, vPESO, vPOSDIG, vNUMDIG) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True
                End If
            Else
                ' This message differs from the mask message at the end, so SP length errors read
                ' differently from other states' format errors.
                vMSG = "Tamanho da Inscrição Estadual está incorreto"
                gFunCheckIE = False
                Exit Function
            End If

        ElseIf (vUF = "AC" And Len(vNum) = 9) Or (vUF = "AM" And Len(vNum) = 9) Or
                (vUF = "CE" And Len(vNum) = 9) Or (vUF = "ES" And Len(vNum) = 9) Or
                (vUF = "GO" And Len(vNum) = 9 And (vNum < "101031050" Or vNum > "101199979")) Or
                (vUF = "MA" And Len(vNum) = 9) Or (vUF = "MS" And Len(vNum) = 9) Or
                (vUF = "PA" And Len(vNum) = 9) Or (vUF = "PB" And Len(vNum) = 9) Or
                (vUF = "PI" And Len(vNum) = 9) Or (vUF = "SC" And Len(vNum) = 9) Or
                (vUF = "SE" And Len(vNum) = 9) Or (vUF = "AC" And Len(vNum) = 13) Or
                (vUF = "BA" And Len(vNum) = 8) Or (vUF = "BA" And Len(vNum) = 9) Or
                (vUF = "DF" And Len(vNum) = 13) Or (vUF = "GO" And Len(vNum) = 9 And vNum >= "101031050" And vNum <= "101199979") Or
                (vUF = "PR" And Len(vNum) = 10) Or (vUF = "PE" And Len(vNum) = 14) Or
                (vUF = "PE" And Len(vNum) = 9) Or (vUF = "RJ" And Len(vNum) = 8) Or
                (vUF = "RS" And Len(vNum) = 10) Or (vUF = "RO" And Len(vNum) = 9) Or
                (vUF = "RO" And Len(vNum) = 14) Then

            ' The ElseIf above admits only the state/length pairs listed there; other pairs fall
            ' to later branches or to the mask message. In this group, And binds tighter than Or,
            ' so the GO term applies only outside the range handled further down. Every state here
            ' shares weights 98765432, position 11 and count 9 with vAUX 0.
            If ((vUF = "AC" And Len(vNum) = 9) Or vUF = "AM" Or vUF = "CE" Or vUF = "ES" Or
               vUF = "GO" And (vNum < "101031050" Or vNum > "101199979") Or
                vUF = "MA" Or vUF = "MS" Or vUF = "TO" Or vUF = "PA" Or vUF = "PB" Or
                vUF = "PI" Or vUF = "SC" Or vUF = "SE") Then

                Dim vAUX As Integer
                Dim vNUMDIG As Integer
                Dim vPESO As String
                Dim vMULTI As Integer
                Dim vPOSDIG As Integer

                vAUX = 0
                vPOSDIG = 11
                vPESO = "98765432"
                vMULTI = 9

                If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                    vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                    gFunCheckIE = False
                    Exit Function
                End If

                gFunCheckIE = True
                Exit Function
            Else
                ' AC with 13 characters runs two passes. The 11-character weights with count 12
                ' come first, then the 12-character weights with count 13, and the first failure
                ' exits.
                If (vUF = "AC" And Len(vNum) = 13) Then
                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    vAUX = 0
                    vPOSDIG = 11
                    vPESO = "43298765432"
                    vMULTI = 12

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    ' Second AC pass. The weight string is one character longer and the count
                    ' rises from 12 to 13.
                    vPESO = "543298765432"
                    vMULTI = 13

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True
                    Exit Function

                ElseIf (vUF = "BA" And Len(vNum) = 8) Then
                    ' For an 8-character BA number, a first character in 0123458 selects position
                    ' 10, and any other first character selects position 11. The two weight
                    ' strings are the same in both variants.
                    If InStr("0123458", Mid(vNum, 1, 1)) > 0 Then
                        Dim vNUMDIG As Integer
                        Dim vPESO As String
                        Dim vMULTI As Integer
                        Dim vAUX As Integer
                        Dim vPOSDIG As Integer


                        vAUX = 0
                        vPOSDIG = 10
                        vPESO = "76543200"
                        vMULTI = 8

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        ' Second BA pass with count 7, after the count-8 pass above has succeeded.
                        vPESO = "87654302"
                        vMULTI = 7

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        gFunCheckIE = True
                    Else
                        Dim vNUMDIG As Integer
                        Dim vPESO As String
                        Dim vMULTI As Integer
                        Dim vAUX As Integer
                        Dim vPOSDIG As Integer


                        vAUX = 0
                        ' This variant differs from the one above only in position 11 instead of
                        ' 10.
                        vPOSDIG = 11
                        vPESO = "76543200"
                        vMULTI = 8

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        vPESO = "87654302"
                        vMULTI = 7

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        gFunCheckIE = True
                        Exit Function
                    End If

                ElseIf (vUF = "BA" And Len(vNum) = 9) Then

                    ' For 9-character BA the second character decides: 6, 7 or 9 selects position
                    ' 11, and anything else selects position 10. The weight pairs are the same in
                    ' both cases.
                    If Mid(vNum, 2, 1) = "6" Or Mid(vNum, 2, 1) = "7" Or Mid(vNum, 2, 1) = "9" Then

                        Dim vNUMDIG As Integer
                        Dim vPESO As String
                        Dim vMULTI As Integer
                        Dim vAUX As Integer
                        Dim vPOSDIG As Integer


                        vAUX = 0
                        ' First of two passes, with count 9. The second pass below uses the
                        ' nine-character weights and count 8.
                        vPOSDIG = 11
                        vPESO = "87654320"
                        vMULTI = 9

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        vPESO = "987654302"
                        vMULTI = 8

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        gFunCheckIE = True
                    Else
                        Dim vNUMDIG As Integer
                        Dim vPESO As String
                        Dim vMULTI As Integer
                        Dim vAUX As Integer
                        Dim vPOSDIG As Integer


                        vAUX = 0
                        ' Mirror of the branch above with position 10. The rest of the sequence is
                        ' identical.
                        vPOSDIG = 10
                        vPESO = "87654320"
                        vMULTI = 9

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        vPESO = "987654302"
                        vMULTI = 8

                        If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                            vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                            gFunCheckIE = False
                            Exit Function
                        End If

                        gFunCheckIE = True
                    End If

                ElseIf (vUF = "DF" And Len(vNum) = 13) Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' DF runs two passes with 13-character weight strings. The first pass uses
                    ' count 12 and the second uses count 13.
                    vAUX = 0
                    vPOSDIG = 11
                    vPESO = "4329876543200"
                    vMULTI = 12

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    vPESO = "5432987654320"
                    vMULTI = 13

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True

                ElseIf (vUF = "GO" And Len(vNum) = 9 And vNum >= "101031050" And vNum <= "101199979") Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' For 9-character GO numbers in the band 101031050 to 101199979, vAUX is 1
                    ' instead of 0 with the same weights. Because both sides are 9-digit strings,
                    ' the text comparison orders them like numbers.
                    vAUX = 1
                    vPOSDIG = 11
                    vPESO = "98765432"
                    vMULTI = 9

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True
                    Exit Function

                ElseIf (vUF = "PR" And Len(vNum) = 10) Then
                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer

                    ' PR runs two passes over 10 characters: count 9 with the first weights, then
                    ' count 10 with the second.
                    vAUX = 0
                    vPOSDIG = 11
                    vPESO = "3276543200"
                    vMULTI = 9

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    ' Second PR pass. Its weights start with an extra 4 and it uses count 10.
                    vPESO = "4327654320"
                    vMULTI = 10

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True

                ElseIf (vUF = "PE" And Len(vNum) = 14) Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' For 14-character PE, a single pass runs with vAUX 1, count 14 and 14
                    ' weights.
                    vAUX = 1
                    vPOSDIG = 11
                    vPESO = "54321987654320"
                    vMULTI = 14

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If


                    gFunCheckIE = True


                ElseIf (vUF = "PE" And Len(vNum) = 9) Then

                    Dim vAUX As Integer
                    Dim vPosDig As Integer
                    Dim vPESO As String
                    Dim vMaxMult As Integer


                    vAUX = 1
                    vPosDig = 11
                    vPESO = "8765432"
                    vMaxMult = 14

                    ' 9-character PE numbers are judged by IE_Rotina_PE from the digits alone.
                    If Not IE_Rotina_PE(vNum) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True


                ElseIf (vUF = "RS" And Len(vNum) = 10) Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' RS uses a single pass over 10 characters with count 10.
                    vAUX = 0
                    vPOSDIG = 11
                    vPESO = "2987654320"
                    vMULTI = 10

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True

                ElseIf (vUF = "RO" And Len(vNum) = 9) Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' For 9-character RO, the first three weights are zero, with vAUX 1 and count
                    ' 9.
                    vAUX = 1
                    vPOSDIG = 11
                    vPESO = "000654320"
                    vMULTI = 9

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True

                ElseIf (vUF = "RO" And Len(vNum) = 14) Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' For 14-character RO, a single pass runs with vAUX 1 and 14 weights.
                    vAUX = 1
                    vPOSDIG = 11
                    vPESO = "65432987654320"
                    vMULTI = 14

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True
                ElseIf (vUF = "RJ") Then

                    Dim vNUMDIG As Integer
                    Dim vPESO As String
                    Dim vMULTI As Integer
                    Dim vAUX As Integer
                    Dim vPOSDIG As Integer


                    ' Only 8-character RJ values reach this branch, through the pair test above.
                    ' The weight string has 7 characters and the count is 8.
                    vAUX = 0
                    vPOSDIG = 11
                    vPESO = "2765432"
                    vMULTI = 8

                    If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                        vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                        gFunCheckIE = False
                        Exit Function
                    End If

                    gFunCheckIE = True

                End If

            End If

        ElseIf vUF = "AP" And Len(vNum) = 9 Then

            Dim vAUX As Integer
            Dim vNUMDIG As Integer
            Dim vPESO As String
            Dim vMULTI As Integer
            Dim vPOSDIG As Integer

            ' For AP, the value's band selects vNUMDIG and vAUX. Below 030170010 they are 5 and 0,
            ' from 030170010 up to but not including 030190230 they are 9 and 1, and above that
            ' both are 0. For example, 030180000 falls in the middle band. Fixed-length digit
            ' strings compare like numbers.
            If vNum < "030170010" Then
                vNUMDIG = 5
                vAUX = 0
            ElseIf vNum >= "030170010" And vNum < "030190230" Then
                vNUMDIG = 9
                vAUX = 1
            Else
                vNUMDIG = 0
                vAUX = 0
            End If

            ' The weights, position and count are the same for every AP band; only the two values
            ' set above change.
            vPOSDIG = 11
            vPESO = "98765432"
            vMULTI = 9

            If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                gFunCheckIE = False
                Exit Function
            End If

            gFunCheckIE = True

        ElseIf vUF = "TO" And (Len(vNum) = 11 Or Len(vNum) = 9) Then

            ' A 9-character TO value is widened to 11 by inserting 00 after the second character.
            ' For example, 291234567 becomes 29001234567.
            If Len(vNum) = 9 Then
                vNum = Mid(vNum, 1, 2) & "00" & Mid(vNum, 3)
            End If
            Dim vNUMDIG As Integer
            Dim vPESO As String
            Dim vMULTI As Integer
            Dim vAUX As Integer
            Dim vPOSDIG As Integer


            vAUX = 0
            vPOSDIG = 11
            ' Weights 3 and 4 are zero, in the same places as the 00 inserted for 9-character
            ' input.
            vPESO = "98007654320"
            vMULTI = 11

            If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPOSDIG, vMULTI) Then
                vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                gFunCheckIE = False
                Exit Function
            End If

            gFunCheckIE = True

        ElseIf vUF = "MT" Then ' SEFAZ DO MATO GROSSO NÃO TEM REGRA BÁSICA PARA VALIDADE DA IE.

            gFunCheckIE = True
            Exit Function

        ElseIf vUF = "MG" And Len(vNum) = 13 Then

            Dim vPESO As String
            Dim vMULTI As Integer

            ' For 13-character MG, IE_Rotina_A runs first with alternating weights 1 and 2 and
            ' compares against character 12. IE_Rotina_E then runs only if that first check
            ' succeeds.
            vPESO = "121212121212"
            vMULTI = 12

            If Not IE_Rotina_A(vNum, vPESO, vMULTI) Then
                vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                gFunCheckIE = False
                Exit Function
            End If

            Dim vAUX As Integer
            Dim vPosDig As Integer
            Dim vNUMDIG As Integer


            vAUX = 0
            vPosDig = 11
            ' Second MG pass over all 13 characters at position 11. Both passes must succeed.
            vPESO = "32YX98765432"
            vMULTI = 13

            If Not IE_Rotina_E(vNum, vPESO, vNUMDIG, vAUX, vPosDig, vMULTI) Then
                vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                gFunCheckIE = False
                Exit Function
            End If
            gFunCheckIE = True

        ElseIf vUF = "RR" And Len(vNum) = 9 Then

            Dim vAUX As Integer
            Dim vPosDig As Integer
            Dim vPESO As String
            Dim vMaxMult As Integer


            ' For RR, IE_Rotina_D is called with position 9 and count 9 over nine weights ending
            ' in zero.
            vAUX = 0
            vPosDig = 9
            vPESO = "123456780"
            vMaxMult = 9

            If Not IE_Rotina_D(vNum, vPESO, vPosDig, vMaxMult) Then
                vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                gFunCheckIE = False
                Exit Function
            End If

            gFunCheckIE = True

        ElseIf (vUF = "RN" Or vUF = "AL") And Len(vNum) = 9 Then

            Dim vPESO As String
            Dim vMULTI As Integer
            Dim vAUX As Integer
            Dim vPOSDIG As Integer


            ' RN and AL share one rule and call IE_Rotina_BD with position 11 and count 9.
            vAUX = 0
            vPOSDIG = 11
            vPESO = "987654320"
            vMULTI = 9

            If Not IE_Rotina_BD(vNum, vPESO, vPOSDIG, vMULTI) Then
                vMSG = "A Inscrição Estadual está incorreta [" & vUF & "]"
                gFunCheckIE = False
                Exit Function
            End If

            gFunCheckIE = True

        Else

            ' Reached when the state is known but the value's length (or GO range) fits none of
            ' the branches above. The mask is only display text for the message and is never
            ' matched against the input.
            Dim vMASCARA_EST As String

            If vUF = "AC" Or vUF = "DF" Then
                vMASCARA_EST = "99.999.999/999-99"
            ElseIf vUF = "AM" Or vUF = "AP" Or vUF = "CE" Or
                    vUF = "GO" Or vUF = "MS" Or vUF = "MT" Or
                    vUF = "PA" Or vUF = "PB" Or vUF = "PI" Or
                    vUF = "RN" Or vUF = "AL" Then

                vMASCARA_EST = "99.999.999-9"
            ElseIf vUF = "BA" Or vUF = "RJ" Then
                vMASCARA_EST = "99.999.999"
            ElseIf vUF = "ES" Or vUF = "MA" Then
                vMASCARA_EST = "999.999.99-9"
            ElseIf vUF = "MG" Then
                vMASCARA_EST = "999.999.999-9999"
            ElseIf vUF = "MT" Then
                vMASCARA_EST = "9999999999-9"
            ElseIf vUF = "PE" Then
                vMASCARA_EST = "99.9.999.9999999-9 ou 999999999"
            ElseIf vUF = "PR" Then
                vMASCARA_EST = "99.999.999-99"
            ElseIf vUF = "RO" Then
                vMASCARA_EST = "9999999999999-9"
            ElseIf vUF = "RS" Then
                vMASCARA_EST = "999/9999999"
            ElseIf vUF = "SC" Or vUF = "SE" Then
                vMASCARA_EST = "999.999.999"
            ElseIf vUF = "SP" Then
                vMASCARA_EST = "999.999.999-999"
            ElseIf vUF = "TO" Then
                vMASCARA_EST = "99.99.999.999-9"
            End If

            ' The message shows both the state and the expected pattern so the user can see which
            ' format was wanted.
            vMSG = "A Inscrição Estadual está incorreta, ele não se encaixa no padrão do estado [" & vUF & "] [" & vMASCARA_EST & "]"
            gFunCheckIE = False
            Exit Function
        End If

        ' Every rejection exits earlier with False, so reaching this line means the number was
        ' accepted.
        gFunCheckIE = True

    End Function

    ''' <summary>
    ''' Computes a digit and checks it against character vPosDig of vInscTmp. None of the ByRef
    ''' arguments is modified. MG calls it with weights 121212121212 and position 12.
    ''' </summary>
    Public Function IE_Rotina_A(ByRef vInscTmp As String, ByRef vPeso As String, ByRef vPosDig As Integer) As Boolean
        '=========================================
        ' Rotina geral para consistir IEs
        '=========================================
        Dim vValor As String = ""
        ' Sum of the digits of the weighted products. It is not the sum of the products
        ' themselves.
        Dim vSoma As Integer
        Dim vInscOri As String
        vSoma = 0
        ' Builds a copy with 0 inserted after the third character, so the weights line up with
        ' original characters 1-3, then the zero, then characters 4 onward. For example,
        ' 1234567890123 becomes 12304567890123.
        vInscOri = Mid(vInscTmp, 1, 3) & "0" & Mid(vInscTmp, 4)

        Dim i As Integer
        ' Each product is appended as text. A product of 14 (digit 7 times weight 2) adds the
        ' characters 1 and 4. Val of a non-digit or missing character gives 0.
        For i = 1 To Len(vPeso)
            vValor = vValor + Trim(CStr(Val(Mid(vInscOri, i, 1)) * Val(Mid(vPeso, i, 1))))
        Next

        Dim x As Integer
        ' Adds the single digits of the concatenated products, so the product 14 above contributes
        ' 1 + 4 = 5.
        For x = 1 To Len(vValor)
            vSoma = vSoma + Val(Mid(vValor, x, 1))
        Next

        Dim vDig As Integer
        ' Takes the distance up to the next multiple of ten above the sum. A sum of 27 gives
        ' Int(2.7) + 1 = 3, then 30 - 27 = 3. A sum of 30 gives 4, then 40 - 30 = 10.
        vDig = Int(vSoma / 10) + 1
        vDig = vDig * 10
        vDig = vDig - vSoma

        ' An exact multiple of ten yields 10 above, and that result is folded to 0 here. For
        ' example, a sum of 30 gives digit 0.
        If vDig = 10 Then
            vDig = 0
        End If

        ' The comparison uses the original string without the inserted zero, so vPosDig counts
        ' positions in the caller's value.
        If vDig <> Val(Mid(vInscTmp, vPosDig, 1)) Then
            Return False
        End If

        ' Reached only when the computed digit matches the digit at vPosDig.
        Return True
    End Function

End Module
