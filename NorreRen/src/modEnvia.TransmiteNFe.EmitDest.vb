' Writes three groups of an NF-e invoice XML through a caller-supplied XmlWriter: the
' referenced-document block, the issuer block and the recipient block. Each Sub opens its group
' element, writes the children in call order and closes the elements it opened, so the writer must
' already sit inside the parent element the caller expects. Reference and recipient data come from
' the current row of an open SqlDataReader through gFunMostra, while issuer data arrives as
' parameters. Option Compare Text makes every string = and <> here case-insensitive, so an EndUF
' of "ex" still takes the foreign branches.
Option Compare Text

Partial Public Class modEnvia

    ''' <summary>
    ''' Writes at most one NFref group, choosing between a reference built from the row's Ref
    ''' columns and a producer-invoice reference from the _NFRef columns; when neither condition
    ''' holds, nothing is written.
    ''' </summary>
    Public Sub gFunTransmiteNFE_comp(ByRef vfinNFe As String, ByRef vcUF As String, ByRef vCNPJ As String, vFlaCFe As Integer, ByRef xmlNFe As Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)
        ' vfinNFe <> "1" is a Boolean and vFlaCFe an Integer, so Or works bitwise on integers:
        ' False Or 0 gives 0 and skips, while True (-1) or any nonzero vFlaCFe gives a nonzero
        ' value that enters the block.
        If vfinNFe <> "1" Or vFlaCFe Then   'Ajuste
            xmlNFe.WriteStartElement("NFref")
            ' Exactly one child is written, in priority order: an access key wins, then an ECF
            ' counter, and only when both are blank is a refNF built.
            If gFunMostra(rsQuery, "ChaveAcessoRef", "") <> "" Then
                xmlNFe.WriteStartElement("refNFe")
                xmlNFe.WriteString(gFunMostra(rsQuery, "ChaveAcessoRef", ""))
                xmlNFe.WriteEndElement()
            ElseIf gFunMostra(rsQuery, "refECF_nCOO", "") <> "" Then
                ' The ECF fields are copied as stored, with no padding or numeric conversion.
                xmlNFe.WriteStartElement("refECF")
                xmlNFe.WriteStartElement("mod")   '    B11 COD(1/4)     -  Modelo do Documento Fiscal:
                xmlNFe.WriteString(gFunMostra(rsQuery, "refECF_mod", ""))  '2B 2-1 COD Preencher com “2B” (dois “B”)
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("nECF")   '11 -  TX     N/A    3  1-1  NUM Número de ordem sequencial do ECF
                xmlNFe.WriteString(gFunMostra(rsQuery, "refECF_nECF", ""))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("nCOO")   '12 -  TX     N/A    6  1-1  NUM Número do Contador de Ordem de Operação inicial – COO.
                xmlNFe.WriteString(gFunMostra(rsQuery, "refECF_nCOO", ""))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            Else
                ' Unlike the other two children, refNF takes its cUF and CNPJ from the caller's
                ' parameters rather than from the row, and its model is fixed to "01".
                xmlNFe.WriteStartElement("refNF")

                xmlNFe.WriteStartElement("cUF")                                    '        B14 C-02-1       COD Código do estado do emitente - Utilizar a Tabela Anexo (Tabela de UF)
                xmlNFe.WriteString(vcUF)
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("AAMM")
                ' The format string "yyMM" gives the entry date as two year digits followed by two
                ' month digits, as four characters.
                xmlNFe.WriteString(Format(gFunMostra(rsQuery, "DtaEntRef", ""), "yyMM"))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("CNPJ")
                xmlNFe.WriteString(vCNPJ)
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("mod")
                xmlNFe.WriteString("01")
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("serie")
                ' Trim(Val(...)) drops leading zeros and any non-numeric tail, so "001" becomes
                ' "1"; a blank value becomes "0" because Val of an empty string is 0.
                xmlNFe.WriteString(Trim(Val(gFunMostra(rsQuery, "CodSerieRef", ""))))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("nNF")
                xmlNFe.WriteString(Trim(Val(gFunMostra(rsQuery, "CodNotRef", ""))))
                xmlNFe.WriteEndElement()
                ' This closes refNF; the shared close below ends NFref for whichever of the three
                ' children was written.
                xmlNFe.WriteEndElement()
            End If
            xmlNFe.WriteEndElement()
        ElseIf gFunMostra(rsQuery, "SeqInc_NFRef", -1) <> -1 Then
            ' Without an invoice number, nothing is written, even when the other _NFRef columns
            ' are filled.
            If gFunMostra(rsQuery, "nNF_NFRef", "") <> "" Then
                xmlNFe.WriteStartElement("NFref")
                xmlNFe.WriteStartElement("refNFP")

                xmlNFe.WriteStartElement("cUF")
                xmlNFe.WriteString(gFunMostra(rsQuery, "CodUF_NFRef", ""))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("AAMM")
                ' AAMM is written as stored, unlike the refNF branch, which formats a date itself.
                xmlNFe.WriteString(gFunMostra(rsQuery, "AAMM_NFRef", ""))
                xmlNFe.WriteEndElement()

                ' A value of up to 11 characters goes out as CPF and anything longer as CNPJ, so
                ' an 11-digit value is a CPF and a 14-digit one a CNPJ.
                If Len(gFunMostra(rsQuery, "CodCgcCpf_NFRef", "")) <= 11 Then
                    xmlNFe.WriteStartElement("CPF")
                    xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpf_NFRef", ""))
                    xmlNFe.WriteEndElement()
                Else
                    xmlNFe.WriteStartElement("CNPJ")
                    xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpf_NFRef", ""))
                    xmlNFe.WriteEndElement()
                End If

                xmlNFe.WriteStartElement("IE")
                ' An empty state registration is sent as the literal ISENTO so the IE element
                ' always has content.
                If gFunMostra(rsQuery, "InscEst_NFRef", "") = "" Then
                    xmlNFe.WriteString("ISENTO")
                Else
                    xmlNFe.WriteString(gFunMostra(rsQuery, "InscEst_NFRef", ""))
                End If
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("mod")
                xmlNFe.WriteString(gFunMostra(rsQuery, "mod_NFRef", ""))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("serie")
                xmlNFe.WriteString(gFunMostra(rsQuery, "serie_NFRef", ""))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("nNF")
                xmlNFe.WriteString(gFunMostra(rsQuery, "nNF_NFRef", ""))
                xmlNFe.WriteEndElement()

                ' NT 2018.005 Fevereiro de 2019
                ' Criação da tag refCTe para emissão de transporte de Granel Sólido em NF-e avulsa
                If gFunMostra(rsQuery, "refCTe_NFRef", "") <> "" Then
                    xmlNFe.WriteStartElement("refCTe")
                    xmlNFe.WriteString(gFunMostra(rsQuery, "refCTe_NFRef", ""))
                    xmlNFe.WriteEndElement()
                End If

                ' These two closes end refNFP and then NFref, so the optional refCTe sits inside
                ' refNFP after nNF.
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the emit group only from the parameters; free-text fields go through gFunRetHTML,
    ''' while codes such as CNPJ, cMun, CEP, fone and IE are written as received.
    ''' </summary>
    Public Sub gFunTransmiteNFE_emit(ByVal vCNPJ As String, ByVal vxNome As String, ByVal vxFant As String, ByVal vxLgr As String, ByVal vxNro As String, ByVal vxCpl As String,
                                     ByVal vxBairro As String, ByVal vcMun As String, ByVal vxMun As String, ByVal vsUF As String, ByVal vxCEP As String,
                                     ByVal vxFone As String, ByVal vInsEst As String, ByVal vIEST As String, vCRT As String, ByRef xmlNFe As Xml.XmlWriter,
                                     ByRef rsQuery As SqlClient.SqlDataReader)
        xmlNFe.WriteStartElement("emit")

        '<emit>
        xmlNFe.WriteStartElement("CNPJ")
        xmlNFe.WriteString(vCNPJ)
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("xNome")
        xmlNFe.WriteString(gFunRetHTML(vxNome))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("xFant")
        xmlNFe.WriteString(gFunRetHTML(vxFant))
        xmlNFe.WriteEndElement()

        ' Only xLgr is cut to 60 characters, and the cut is applied after gFunRetHTML, so it
        ' counts the converted text.
        xmlNFe.WriteStartElement("enderEmit")      ' NÃO ACEITA CARACTER ESPECIAL
        xmlNFe.WriteStartElement("xLgr")           ' A03  C-03-2        C    60  2-2  VC  Logradouro
        xmlNFe.WriteString(Mid(gFunRetHTML(vxLgr), 1, 60))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("nro")            '      A04 C-04-2         C     60  2-2  VC  Numero
        ' An empty number becomes "." so the nro element is never empty.
        If vxNro = "" Then
            xmlNFe.WriteString(".")
        Else
            xmlNFe.WriteString(gFunRetHTML(vxNro))
        End If
        xmlNFe.WriteEndElement()

        ' The complement is left out entirely when empty, rather than padded like nro and xBairro.
        If vxCpl <> "" Then
            xmlNFe.WriteStartElement("xCpl")       '              A05  C-05-2      C     60  1-2  VC  Complemento
            xmlNFe.WriteString(gFunRetHTML(vxCpl))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("xBairro")        '         A06  C-06-2      C     60  2-2  VC  Bairro
        If vxBairro = "" Then
            xmlNFe.WriteString(".")
        Else
            xmlNFe.WriteString(gFunRetHTML(vxBairro))
        End If
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("cMun")               '        A07  C-07-2    N    7       2-2  NUM Código  do município , utilizar a Tabela do IBGE, informar 9999999 para
        xmlNFe.WriteString(vcMun)                       'operações com o exterior.
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("xMun")                '       A08  C-08-2       C    60  2-2  VC  Nome  do  município, informar EXTERIOR para operações com o
        xmlNFe.WriteString(gFunRetHTML(vxMun))          'exterior.
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("UF")                  '       A09  C-09-2       C    2       2-2  CARAC UF Sigla  da  UF,  informar  EX  para  operações  com
        xmlNFe.WriteString(gFunRetHTML(vsUF))           'o exterior.
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CEP")                '  A10  C-10-2  N   8   1-2  NUM   Código  do  CEP
        xmlNFe.WriteString(vxCEP)                       ',  informar  NÃO  EXISTE  em  operações  com  o  exterior.
        xmlNFe.WriteEndElement()

        ' Country code and name are fixed to Brazil whatever the address parameters hold.
        xmlNFe.WriteStartElement("cPais")              '       A11  C-11-2    N    4    0-2  NUM  Código  do  País   utilizar a tabela do BACEN (Anexo VI - Tabela
        xmlNFe.WriteString("1058")                      'de  Países),informar  1058  (Brasil)  para  opções  com  o  exterior.
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("xPais")               '       A12  C-12-2    C    60   0-2  VC  Nome  do  País,  informar BRASIL para operações com o exterior.
        xmlNFe.WriteString("Brasil")
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("fone")                 '             A13  C-13-2  N    14   0-2 NUM   Telefone
        xmlNFe.WriteString(vxFone)
        xmlNFe.WriteEndElement()

        ' Closes enderEmit; IE, IEST and CRT are written as direct children of emit, so they must
        ' stay after this line.
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("IE")                  '        A14  C-14-1  N        2-14  VC  Inscrição  Estadual  do  Emitente
        xmlNFe.WriteString(vInsEst)
        xmlNFe.WriteEndElement()

        ' IEST appears only when a value is passed.
        If vIEST <> "" Then
            xmlNFe.WriteStartElement("IEST")            '          A15  C-15-2  N        2-14  VC  Inscrição Estadual do Substituto Tributário
            xmlNFe.WriteString(vIEST)
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("CRT")                '             C21  C-21-2  E    1       1-1  NUM  Código de Regime Tributário. Este campo será obrigatório
        ' Trim removes surrounding spaces, so " 3 " is written as "3".
        xmlNFe.WriteString(Trim(vCRT))
        xmlNFe.WriteEndElement()

        ' Closes emit, the element opened at the top of this Sub.
        xmlNFe.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Builds the dest group from the current row: identification, name, address with phone, IE
    ''' indicator, optional IE and optional ISUF, in that order.
    ''' </summary>
    Public Sub gFunTransmiteNFE_dest(ByRef xmlNFe As Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)
        xmlNFe.WriteStartElement("dest")
        ' EX as the state marks a foreign recipient; this test is repeated for the address and for
        ' indIEDest.
        If gFunMostra(rsQuery, "EndUF", "") = "EX" Then
            ' For versions 3.10 and 4.00, idEstrangeiro is written; it holds CodReg unless that is
            ' blank or ISENTO, in which case the element is left empty. Any other version gets an
            ' empty CNPJ element instead.
            If mnVersao = "3.10" Or mnVersao = "4.00" Then
                xmlNFe.WriteStartElement("idEstrangeiro")
                'Esta TAG poderá ser informado ISENTO para contribuinte que possua inscrição estadual, desde que não esteja obrigado 
                'a inscrever-se no cadastro de contribuintes estadual (CONFAZ/155/2016).
                If gFunMostra(rsQuery, "CodReg", "") <> "ISENTO" And gFunMostra(rsQuery, "CodReg", "") <> "" Then
                    xmlNFe.WriteString(gFunMostra(rsQuery, "CodReg", ""))
                End If

                xmlNFe.WriteEndElement()
            Else
                xmlNFe.WriteStartElement("CNPJ")

                xmlNFe.WriteEndElement()
            End If


        Else
            ' se tiver cnpj preencher , se não tiver preencher com o CPF
            If Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) > 11 Then
                'CNPJ
                xmlNFe.WriteStartElement("CNPJ")
                ' The length test uses the trimmed value but the untrimmed one is written; more
                ' than 11 characters gives CNPJ, 1 to 11 gives CPF, and a blank document writes
                ' neither.
                xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpf", ""))
                xmlNFe.WriteEndElement()
            ElseIf Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) > 0 And Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) <= 11 Then
                'CPF
                xmlNFe.WriteStartElement("CPF")
                xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpf", ""))
                xmlNFe.WriteEndElement()
            End If
        End If


        xmlNFe.WriteStartElement("xNome")
        ' In environment "2" the recipient name is replaced by a fixed notice, and the real RazSoc
        ' is not sent.
        If mnTipAmb = "2" Then
            xmlNFe.WriteString(Mid(gFunRetHTML("NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL"), 1, 60))
        Else
            xmlNFe.WriteString(Mid(gFunRetHTML(gFunMostra(rsQuery, "RazSoc", "")), 1, 60))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("enderDest")
        xmlNFe.WriteStartElement("xLgr")
        ' Street type and name are joined with a space, e.g. "RUA" and "DAS FLORES" give "RUA DAS
        ' FLORES"; Trim drops the spare space when one part is empty, and the 60-character cut
        ' happens after gFunRetHTML.
        xmlNFe.WriteString(Mid(gFunRetHTML(Trim(gFunMostra(rsQuery, "EndLog", "") + " " + gFunMostra(rsQuery, "EndNom", ""))), 1, 60))
        xmlNFe.WriteEndElement()

        If gFunMostra(rsQuery, "EndUF", "") = "EX" Then
            ' Foreign addresses get fixed placeholders for number, municipality code, city and
            ' state, so only the neighbourhood and the country come from the row.
            xmlNFe.WriteStartElement("nro")
            xmlNFe.WriteString(".")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("xBairro")
            If gFunMostra(rsQuery, "EndBai", "") <> "" Then
                xmlNFe.WriteString(gFunMostra(rsQuery, "EndBai", ""))
            Else
                ' A foreign address always has xBairro, falling back to "..", whereas the domestic
                ' branch omits it when blank.
                xmlNFe.WriteString("..")
            End If
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("cMun")
            xmlNFe.WriteString("9999999")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("xMun")
            xmlNFe.WriteString("EXTERIOR")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("UF")
            xmlNFe.WriteString("EX")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("cPais")
            ' Val strips leading zeros from the country code, so "01234" is written as "1234".
            xmlNFe.WriteString(Trim(Val(gFunMostra(rsQuery, "CodPais", ""))))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("xPais")
            xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "NomPais", "")))
            xmlNFe.WriteEndElement()

        Else
            If gFunMostra(rsQuery, "EndNum", "") <> "" Then
                ' The number is split at its first space after trimming: "120 APTO 5" gives nro
                ' "120" and xCpl "APTO 5"; without a space, the whole value is the number and no
                ' xCpl is written.
                Dim vxNro As String = Trim(gFunMostra(rsQuery, "EndNum", ""))
                Dim xCpl As String = ""
                If InStr(vxNro, " ", CompareMethod.Text) > 0 Then
                    xCpl = Mid(vxNro, InStr(vxNro, " ", CompareMethod.Text) + 1)
                    vxNro = Mid(vxNro, 1, InStr(vxNro, " ", CompareMethod.Text) - 1)
                End If
                xmlNFe.WriteStartElement("nro")
                xmlNFe.WriteString(gFunRetHTML(vxNro))
                xmlNFe.WriteEndElement()
                If xCpl <> "" Then
                    xmlNFe.WriteStartElement("xCpl")
                    xmlNFe.WriteString(gFunRetHTML(xCpl))
                    xmlNFe.WriteEndElement()
                End If
            Else
                ' A missing number becomes "." so nro is always present.
                xmlNFe.WriteStartElement("nro")
                xmlNFe.WriteString(".")
                xmlNFe.WriteEndElement()
            End If

            If Trim(gFunMostra(rsQuery, "EndBai", "")) <> "" Then
                xmlNFe.WriteStartElement("xBairro")
                xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "EndBai", "")))
                xmlNFe.WriteEndElement()
            End If

            xmlNFe.WriteStartElement("cMun")
            xmlNFe.WriteString(gFunMostra(rsQuery, "CodMun", ""))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("xMun")
            xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "EndCid", "")))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("UF")
            xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "EndUF", "")))
            xmlNFe.WriteEndElement()

            ' CEP is optional here and is written only when the row has one.
            If gFunMostra(rsQuery, "EndCEP", "") <> "" Then
                xmlNFe.WriteStartElement("CEP")
                xmlNFe.WriteString(gFunMostra(rsQuery, "EndCEP", ""))
                xmlNFe.WriteEndElement()
            End If

            ' Domestic recipients always get the fixed Brazil country code and name.
            xmlNFe.WriteStartElement("cPais")
            xmlNFe.WriteString("1058")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("xPais")
            xmlNFe.WriteString("Brasil")
            xmlNFe.WriteEndElement()
        End If

        If gFunMostra(rsQuery, "NumTel", "") <> "" Then
            ' Area code and number are joined before gFunRetorna1Fone, and gFunRetornaNumero is
            ' then applied to the result used below.
            Dim w As String = gFunRetorna1Fone(gFunMostra(rsQuery, "DDD", "") + gFunMostra(rsQuery, "NumTel", ""))
            w = gFunRetornaNumero(w)
            xmlNFe.WriteStartElement("fone")
            ' A value of 8 characters or fewer gets "11" in front, e.g. "34567890" becomes
            ' "1134567890".
            If Len(w) <= 8 Then
                w = "11" + w
            End If
            ' This runs after the prefix step, so only longer values can still start with zero;
            ' "011987654321" becomes "11987654321".
            If Mid(w, 1, 1) = "0" Then
                w = Mid(w, 2)
            End If
            xmlNFe.WriteString(w)
            xmlNFe.WriteEndElement()
        End If

        ' The phone is written before this close, so fone ends up inside enderDest, as the last
        ' child.
        xmlNFe.WriteEndElement() 'fecha endDest das tags acima

        ' Foreign recipients always get indicator 9 and no IE element.
        If gFunMostra(rsQuery, "EndUF", "") = "EX" Then
            xmlNFe.WriteStartElement("indIEDest")
            xmlNFe.WriteString("9")
            xmlNFe.WriteEndElement()
        ElseIf Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) > 0 And Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) <= 11 Then
            xmlNFe.WriteStartElement("indIEDest")
            ' For a CPF-length document, ISENTO or ISENTA gives 2 and anything else gives 9; no IE
            ' element follows in either case.
            If UCase(gFunMostra(rsQuery, "CodReg", "")) = "ISENTO" Or UCase(gFunMostra(rsQuery, "CodReg", "")) = "ISENTA" Then
                xmlNFe.WriteString("2")
            Else
                xmlNFe.WriteString("9")
            End If
            xmlNFe.WriteEndElement()
        ElseIf UCase(gFunMostra(rsQuery, "CodReg", "")) = "ISENTO" Or gFunMostra(rsQuery, "CodReg", "") = "" Or UCase(gFunMostra(rsQuery, "CodReg", "")) = "ISENTA" Then
            ' O indicador de IE do destinatário:
            '1 – Contribuinte ICMS (informar a IE do destinatário);
            '2 - Contribuinte isento de Inscrição no cadastro de Contribuintes de qualquer UF;
            ' - Ajustes                                                  -02/02/12
            '9 – Não Contribuinte, que pode ou não possuir Inscrição Estadual no Cadastro de Contribuintes do ICMS
            xmlNFe.WriteStartElement("indIEDest")
            ' Here an empty CodReg gives 9 and ISENTO or ISENTA gives 2, as in the CPF
            ' branch.
            If gFunMostra(rsQuery, "CodReg", "") <> "" Then
                xmlNFe.WriteString("2")
            Else
                xmlNFe.WriteString("9")
            End If
            xmlNFe.WriteEndElement()
        Else
            ' Reached for a CNPJ or blank document whose CodReg is a real registration. CFOPs
            ' starting with 6107 or 6108 give 9, all others 1, and the IE element is written in
            ' both cases.
            xmlNFe.WriteStartElement("indIEDest")
            If Mid(gFunMostra(rsQuery, "CfoOpr", ""), 1, 4) = "6107" Or Mid(gFunMostra(rsQuery, "CfoOpr", ""), 1, 4) = "6108" Then
                xmlNFe.WriteString("9")
            Else
                xmlNFe.WriteString("1")
            End If
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("IE")
            xmlNFe.WriteString(gFunRetornaNumero(gFunMostra(rsQuery, "CodReg", "")))
            xmlNFe.WriteEndElement()
        End If

        ' ISUF is written only when gFunRetornaNumero leaves something of the Suframa value, so a
        ' blank column adds no element.
        If gFunRetornaNumero(gFunMostra(rsQuery, "Suframa", "")) <> "" Then
            xmlNFe.WriteStartElement("ISUF")
            xmlNFe.WriteString(gFunRetornaNumero(gFunMostra(rsQuery, "Suframa", "")))
            xmlNFe.WriteEndElement()
        End If

        ' Closes dest, the element opened at the top of this Sub.
        xmlNFe.WriteEndElement()
    End Sub
End Class
