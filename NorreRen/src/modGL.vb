Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' Globals and helpers of the NF-e library: service addresses, NF-e parameters, the DANFE layout
''' shared by modEnvia and modPrint_PDF, and the per-company settings kept in the registry under
''' HKCU\Software\SMSNFe\&lt;folder&gt;[\NNN].
''' </summary>
Public Module modGL

    '-----------------------------------------------------------------------
    ' Endereços dos web services (lidos pelos proxies no construtor)
    '-----------------------------------------------------------------------
    Public gURL_NfeRecepcao As String
    Public gURL_NfeRetRecepcao As String
    Public gURL_NfeConsulta As String
    Public gURL_NfeInutilizacao As String
    Public gURL_RecepcaoEvento As String
    Public gURL_NFeDistribuicaoDFe As String
    Public gURL_ConsultaQRCode As String
    Public gURL_ConsultaNFCe As String

    ' NFC-e: identificador e código de segurança do contribuinte (QR Code)
    Public gcIdToken As String
    Public gCSC As String

    '-----------------------------------------------------------------------
    ' Parâmetros (SysParametro)
    '-----------------------------------------------------------------------
    Public gParImpRasc As Boolean
    Public gParNfeDecICMS As Integer
    Public gParNfeDecVlrUnit As Integer
    Public gParNfeImpDadAdic As Integer
    Public gParHabUniNFe As Integer
    Public gParValorFixoOutros As Decimal

    ' Margens da DANFE em centímetros (MargTop / MargEsq)
    Public gMargTop As Single
    Public gMargEsq As Single

    '-----------------------------------------------------------------------
    ' Dados da NF-e em processamento
    '-----------------------------------------------------------------------
    Public mnTipAmb As String        ' 1 - Produção, 2 - Homologação
    Public mnVersao As String        ' Versão do leiaute (2.00, 3.10, 4.00)
    Public mnUF As String            ' UF ou autorizador (SVRS, SVAN, MT...)
    Public mnContig As Boolean       ' DANFE em contingência
    Public mnContig2 As Boolean      ' contingência com justificativa (cont_xJust / cont_dhCont)
    Public msContxJust As String
    Public msContdhCont As String

    ' Opções de impressão da DANFE (registro)
    Public mnFlaImpFatura As Integer
    Public mnFlaImpDescricao As Integer
    Public mnFlaFaturaVista As Integer
    Public mnFlaImpPedVenda As Integer
    Public mnFlaPrtNfFrete As Integer
    Public mnFlaPrtFreCanh As Integer
    Public mnFlaPrtDtaSai As Integer
    Public mnFlaPrtDadAdic As Integer
    Public mnFlaPrtSYDEVIK As Integer

    '-----------------------------------------------------------------------
    ' Leiaute do quadro de produtos da DANFE
    '-----------------------------------------------------------------------
    ' Topo das linhas de produto na primeira página e nas seguintes, e base do quadro (cm).
    ' O quadro começa em 17,85 cm (8,58 cm nas páginas seguintes) com 0,45 cm de cabeçalho;
    ' termina acima de "DADOS ADICIONAIS" (24,99 cm).
    Public mnTopQuadProd As Single = 18.35
    Public mnTopQuadProd2 As Single = 9.08
    Public mnBotQuadProd As Single = 24.9

    ' Início de cada coluna (em unidades de desenho, já somadas a partir da margem)
    Public mnPrtIniVDe As Single
    Public mnPrtIniCFi As Single
    Public mnPrtIniCst As Single
    Public mnPrtIniCfo As Single
    Public mnPrtIniUND As Single
    Public mnPrtIniQtd As Single
    Public mnPrtIniVUn As Single
    Public mnPrtIniVTo As Single
    Public mnPrtIniBIc As Single
    Public mnPrtIniIcm As Single
    Public mnPrtIniVIP As Single
    Public mnPrtIniAIc As Single
    Public mnPrtIniAIp As Single

    ' Largura de cada coluna (em unidades de desenho)
    Public mnPrtLarCod As Double
    Public mnPrtLarVDe As Double
    Public mnPrtLarCFi As Double
    Public mnPrtLarCst As Double
    Public mnPrtLarCfo As Double
    Public mnPrtLarUND As Double
    Public mnPrtLarQtd As Double
    Public mnPrtLarVUn As Double
    Public mnPrtLarVTo As Double
    Public mnPrtLarBIc As Double
    Public mnPrtLarIcm As Double
    Public mnPrtLarVIP As Double
    Public mnPrtLarAIc As Double
    Public mnPrtLarAIp As Double

    ' VarType de um Char (VB6 vbChar)
    Public Const vbChar As Integer = VariantType.Char

    Private Const mcRegRaiz As String = "Software\SMSNFe"

    '-----------------------------------------------------------------------
    ' Registro
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' Turns a folder into a registry section name: the drive colon is dropped, "/" becomes "\"
    ''' and leading/trailing separators are removed ("C:\Sistema\NFe" gives "C\Sistema\NFe").
    ''' </summary>
    Public Function gFunGetPath(ByVal vPath As String) As String
        vPath = Replace(Replace(Trim(vPath & ""), ":", ""), "/", "\")
        Do While Left(vPath, 1) = "\"
            vPath = Mid(vPath, 2)
        Loop
        Do While Right(vPath, 1) = "\"
            vPath = Left(vPath, Len(vPath) - 1)
        Loop
        Return vPath
    End Function

    Private Function mFunChaveRegistro(ByVal vSeqEmp As Integer) As String
        Dim vChave As String = mcRegRaiz
        Dim vPath As String = gFunGetPath(System.Environment.CurrentDirectory)

        If vPath <> "" Then vChave = vChave & "\" & vPath
        If vSeqEmp > 1 Then vChave = vChave & "\" & Format(vSeqEmp, "000")
        Return vChave
    End Function

    Private Function mFunLeRegistro(ByVal vChave As String, ByVal vNome As String) As String
        Using vKey As RegistryKey = Registry.CurrentUser.OpenSubKey(vChave)
            If vKey Is Nothing Then Return ""
            Dim vValor As Object = vKey.GetValue(vNome)
            If vValor Is Nothing Then Return ""
            Return CStr(vValor)
        End Using
    End Function

    Private Sub mSubGravaRegistro(ByVal vChave As String, ByVal vNome As String, ByVal vValor As String)
        Using vKey As RegistryKey = Registry.CurrentUser.CreateSubKey(vChave)
            vKey.SetValue(vNome, vValor & "")
        End Using
    End Sub

    ''' <summary>
    ''' Reads a setting of the company vSeqEmp. An empty value is taken from the old common key
    ''' HKCU\Software\SMSNFe (which is then blanked) or else from vDefault, and is written back.
    ''' </summary>
    Public Function gFunPegaRegistro(ByVal vChave As String, ByVal vDefault As String, Optional ByVal vSeqEmp As Integer = 1) As String
        Dim t As String = mFunLeRegistro(mFunChaveRegistro(vSeqEmp), vChave)

        If t = "" Then
            t = mFunLeRegistro(mcRegRaiz, vChave)
            If t <> "" Then
                mSubGravaRegistro(mcRegRaiz, vChave, "")
            Else
                t = vDefault & ""
            End If
            mSubGravaRegistro(mFunChaveRegistro(vSeqEmp), vChave, t)
        End If
        Return t
    End Function

    Public Sub gFunGravaRegistro(ByVal vChave As String, ByVal vValor As String, Optional ByVal vSeqEmp As Integer = 1)
        mSubGravaRegistro(mFunChaveRegistro(vSeqEmp), vChave, vValor)
    End Sub

    ''' <summary>
    ''' Settings of the SAT (CF-e) module, kept apart in the SAT subkey of the company key.
    ''' </summary>
    Public Function gFunPegaRegistro_SAT(ByVal vChave As String, ByVal vDefault As String, Optional ByVal vSeqEmp As Integer = 1) As String
        Dim vKey As String = mFunChaveRegistro(vSeqEmp) & "\SAT"
        Dim t As String = mFunLeRegistro(vKey, vChave)

        If t = "" Then
            t = vDefault & ""
            mSubGravaRegistro(vKey, vChave, t)
        End If
        Return t
    End Function

    '-----------------------------------------------------------------------
    ' Endereço do web service por ambiente, UF (autorizador), versão e serviço
    '-----------------------------------------------------------------------
    ' autorizador|serviço|versão|produção|homologação
    Private ReadOnly mTabServico() As String = { _
        "SP|RecepcaoEvento|4.00|https://nfe.fazenda.sp.gov.br/ws/nferecepcaoevento4.asmx|https://homologacao.nfe.fazenda.sp.gov.br/ws/nferecepcaoevento4.asmx", _
        "SP|RecepcaoEvento|3.10|https://nfe.fazenda.sp.gov.br/ws/recepcaoevento.asmx|https://homologacao.nfe.fazenda.sp.gov.br/ws/recepcaoevento.asmx", _
        "RS|RecepcaoEvento|4.00|https://nfe.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx|https://nfe-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", _
        "RS|RecepcaoEvento|3.10|https://nfe.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx|https://nfe-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx", _
        "SVRS|RecepcaoEvento|4.00|https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx|https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", _
        "SVRS|RecepcaoEvento|3.10|https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx|https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento.asmx", _
        "SVAN|RecepcaoEvento|4.00|https://www.sefazvirtual.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx|https://hom.sefazvirtual.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", _
        "SVAN|RecepcaoEvento|3.10|https://www.sefazvirtual.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx|https://hom.sefazvirtual.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx", _
        "SVC-AN|RecepcaoEvento|4.00|https://www.svc.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx|https://hom.svc.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", _
        "SVC-AN|RecepcaoEvento|3.10|https://www.svc.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx|https://hom.svc.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx", _
        "AN|RecepcaoEvento|4.00|https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx|https://hom.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", _
        "AN|RecepcaoEvento|3.10|https://www.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx|https://hom.nfe.fazenda.gov.br/RecepcaoEvento/RecepcaoEvento.asmx", _
        "MG|RecepcaoEvento|4.00|https://nfe.fazenda.mg.gov.br/nfe2/services/NFeRecepcaoEvento4|https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeRecepcaoEvento4", _
        "PR|RecepcaoEvento|4.00|https://nfe.sefa.pr.gov.br/nfe/NFeRecepcaoEvento4|https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeRecepcaoEvento4", _
        "BA|RecepcaoEvento|4.00|https://nfe.sefaz.ba.gov.br/webservices/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx|https://hnfe.sefaz.ba.gov.br/webservices/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", _
        "GO|RecepcaoEvento|4.00|https://nfe.sefaz.go.gov.br/nfe/services/NFeRecepcaoEvento4|https://homolog.sefaz.go.gov.br/nfe/services/NFeRecepcaoEvento4", _
        "MS|RecepcaoEvento|4.00|https://nfe.sefaz.ms.gov.br/ws/NFeRecepcaoEvento4|https://hom.nfe.sefaz.ms.gov.br/ws/NFeRecepcaoEvento4", _
        "MT|RecepcaoEvento|4.00|https://nfe.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento4|https://homologacao.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento4", _
        "PE|RecepcaoEvento|4.00|https://nfe.sefaz.pe.gov.br/nfe-service/services/NFeRecepcaoEvento4|https://nfehomolog.sefaz.pe.gov.br/nfe-service/services/NFeRecepcaoEvento4", _
        "AM|RecepcaoEvento|4.00|https://nfe.sefaz.am.gov.br/services2/services/RecepcaoEvento4|https://homnfe.sefaz.am.gov.br/services2/services/RecepcaoEvento4"}

    ''' <summary>
    ''' Address of vServico for the authoriser of vUF ("SCAN" = SVC-AN), version 4.00 or the older
    ''' layouts, in production (vTpAmb 1) or homologation. "" when the table has no address; the
    ''' callers then keep the registry value.
    ''' </summary>
    Public Function gFunProcuraService(ByVal vTpAmb As String, ByVal vUF As String, ByVal vVersao As String, ByVal vServico As String) As String
        Dim vAut As String
        Dim vVer As String = IIf(vVersao = "4.00", "4.00", "3.10")

        vServico = Replace(vServico, "_SCAN", "")
        Select Case UCase(Trim(vUF))
            Case "SCAN", "SVC", "SVC-AN"
                vAut = "SVC-AN"
            Case "SVAN", "MA"
                vAut = "SVAN"
            Case "", "SP"
                vAut = "SP"
            Case "AN", "RS", "MG", "PR", "BA", "GO", "MS", "MT", "PE", "AM"
                vAut = UCase(Trim(vUF))
            Case Else
                vAut = "SVRS"
        End Select

        For Each vLinha As String In mTabServico
            Dim vCampos() As String = Split(vLinha, "|")
            If vCampos(0) = vAut And vCampos(1) = vServico And vCampos(2) = vVer Then
                If Trim(vTpAmb) = "1" Then Return vCampos(3) Else Return vCampos(4)
            End If
        Next
        Return ""
    End Function

    '-----------------------------------------------------------------------
    ' XML
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' The first element vTag of the XML text, with its tags ("&lt;nProt&gt;123&lt;/nProt&gt;"), or "".
    ''' </summary>
    Public Function gFunPegaXML(ByVal vXML As String, ByVal vTag As String) As String
        Dim vIni As Integer = 1
        Dim vFim As Integer
        Dim vCar As String

        vXML = vXML & ""
        Do
            vIni = InStr(vIni, vXML, "<" & vTag, CompareMethod.Binary)
            If vIni = 0 Then Return ""
            vCar = Mid(vXML, vIni + Len(vTag) + 1, 1)
            If vCar = ">" Or vCar = "/" Or vCar = " " Or vCar = vbCr Or vCar = vbLf Or vCar = vbTab Then Exit Do
            vIni = vIni + 1
        Loop

        vFim = InStr(vIni, vXML, ">", CompareMethod.Binary)
        If Mid(vXML, vFim - 1, 1) = "/" Then Return Mid(vXML, vIni, vFim - vIni + 1)

        vFim = InStr(vIni, vXML, "</" & vTag & ">", CompareMethod.Binary)
        If vFim = 0 Then Return ""
        Return Mid(vXML, vIni, vFim + Len(vTag) + 3 - vIni)
    End Function

    ''' <summary>
    ''' The first element named vTag below vNode (any depth, document order, exact name), or Nothing.
    ''' </summary>
    Public Function gFunRetXML(ByVal vNode As XmlNode, ByVal vTag As String) As XmlNode
        If vNode Is Nothing Then Return Nothing
        For Each vFilho As XmlNode In vNode.ChildNodes
            If vFilho.NodeType = XmlNodeType.Element Then
                If vFilho.LocalName = vTag Then Return vFilho
                Dim vAchou As XmlNode = gFunRetXML(vFilho, vTag)
                If vAchou IsNot Nothing Then Return vAchou
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Text of the first element named vTag below vNode, or "".
    ''' </summary>
    Public Function gFunRetText(ByVal vNode As XmlNode, ByVal vTag As String) As String
        Dim vAchou As XmlNode = gFunRetXML(vNode, vTag)
        If vAchou Is Nothing Then Return ""
        Return vAchou.InnerText
    End Function

    ''' <summary>
    ''' The versao attribute of infNFe in an NF-e XML text ("4.00"), or "".
    ''' </summary>
    Public Function gFunPegaVersao(ByVal vXML As String) As String
        Dim vIni As Integer = InStr(vXML & "", "<infNFe", CompareMethod.Binary)
        If vIni = 0 Then Return ""
        Dim vFim As Integer = InStr(vIni, vXML, ">", CompareMethod.Binary)
        If vFim = 0 Then Return ""
        Dim vTag As String = Mid(vXML, vIni, vFim - vIni)
        vIni = InStr(vTag, "versao=""", CompareMethod.Binary)
        If vIni = 0 Then Return ""
        vTag = Mid(vTag, vIni + 8)
        Return Left(vTag, InStr(vTag, """") - 1)
    End Function

    '-----------------------------------------------------------------------
    ' Textos
    '-----------------------------------------------------------------------
    Private Function mFunTexto(ByVal vValor As Object) As String
        If vValor Is Nothing OrElse IsDBNull(vValor) Then Return ""
        Return CStr(vValor)
    End Function

    ''' <summary>
    ''' Text for an NF-e field: line breaks and tabs become spaces, control characters are
    ''' dropped, repeated spaces become one and the ends are trimmed (the layout allows no
    ''' leading, trailing or double blanks).
    ''' </summary>
    Public Function gFunRetHTML(ByVal vValor As Object) As String
        Dim vTexto As String = mFunTexto(vValor)
        Dim vRet As New System.Text.StringBuilder

        For Each c As Char In vTexto
            If c = vbCr Or c = vbLf Or c = vbTab Then c = " "c
            If AscW(c) < 32 Then Continue For
            If c = " "c AndAlso vRet.Length > 0 AndAlso vRet(vRet.Length - 1) = " "c Then Continue For
            vRet.Append(c)
        Next
        Return Trim(vRet.ToString)
    End Function

    ''' <summary>
    ''' Text for the CF-e SAT XML: like gFunRetHTML, without the characters the SAT refuses
    ''' (&lt; &gt; &amp; " ').
    ''' </summary>
    Public Function gFunTrataStringXML(ByVal vTexto As String) As String
        vTexto = gFunRetHTML(vTexto)
        For Each c As String In New String() {"<", ">", "&", """", "'"}
            vTexto = Replace(vTexto, c, "")
        Next
        Return Trim(Replace(vTexto, "  ", " "))
    End Function

    ''' <summary>
    ''' Removes accents and cedillas ("Ação" gives "Acao").
    ''' </summary>
    Public Function gFunTiraAcento(ByVal vTexto As String) As String
        Dim vDec As String = mFunTexto(vTexto).Normalize(System.Text.NormalizationForm.FormD)
        Dim vRet As New System.Text.StringBuilder

        For Each c As Char In vDec
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark Then vRet.Append(c)
        Next
        Return vRet.ToString.Normalize(System.Text.NormalizationForm.FormC)
    End Function

    ''' <summary>
    ''' Notes text for printing: NULL gives "", line breaks become CR LF (the break the print
    ''' routines split on) and the ends are trimmed.
    ''' </summary>
    Public Function gFunTrataObs(ByVal vObs As Object) As String
        Dim vTexto As String = mFunTexto(vObs)
        vTexto = Replace(Replace(vTexto, vbCrLf, vbLf), vbCr, vbLf)
        Return Trim(Replace(vTexto, vbLf, vbCrLf))
    End Function

    Public Function gFunStrSubstitui(ByVal vTexto As Object, ByVal vDe As String, ByVal vPara As String) As String
        Dim vRet As String = mFunTexto(vTexto)
        If vDe = "" Then Return vRet
        Return vRet.Replace(vDe, vPara & "")
    End Function

    ''' <summary>
    ''' Returns the text before the first vDelim and removes it, with the delimiter, from vTexto;
    ''' without a delimiter returns all of vTexto and empties it. The token is trimmed.
    ''' </summary>
    Public Function gFunPegaPalDelimitado(ByRef vTexto As String, ByVal vDelim As String) As String
        Dim vRet As String
        Dim vPos As Integer

        vTexto = vTexto & ""
        vPos = InStr(vTexto, vDelim, CompareMethod.Binary)
        If vPos = 0 Or vDelim = "" Then
            vRet = vTexto
            vTexto = ""
        Else
            vRet = Left(vTexto, vPos - 1)
            vTexto = Mid(vTexto, vPos + Len(vDelim))
        End If
        Return Trim(vRet)
    End Function

    ''' <summary>
    ''' Only the digits of vTexto ("(11) 3333-4444" gives "1133334444").
    ''' </summary>
    Public Function gFunRetornaNumero(ByVal vTexto As Object) As String
        Dim vRet As New System.Text.StringBuilder
        For Each c As Char In mFunTexto(vTexto)
            If c >= "0"c And c <= "9"c Then vRet.Append(c)
        Next
        Return vRet.ToString
    End Function

    ''' <summary>
    ''' CNPJ (14 digits) as 99.999.999/9999-99 and CPF (11 digits) as 999.999.999-99; any other
    ''' text is returned trimmed.
    ''' </summary>
    Public Function gFunFormataCGCCPF(ByVal vDoc As Object) As String
        Dim vNum As String = gFunRetornaNumero(vDoc)

        If Len(vNum) = 14 Then
            Return Mid(vNum, 1, 2) & "." & Mid(vNum, 3, 3) & "." & Mid(vNum, 6, 3) & "/" & Mid(vNum, 9, 4) & "-" & Mid(vNum, 13, 2)
        ElseIf Len(vNum) = 11 Then
            Return Mid(vNum, 1, 3) & "." & Mid(vNum, 4, 3) & "." & Mid(vNum, 7, 3) & "-" & Mid(vNum, 10, 2)
        End If
        Return Trim(mFunTexto(vDoc))
    End Function

    ''' <summary>
    ''' Number of decimals vValor really uses (trailing zeros ignored), at most vMaxDec and at
    ''' least vMinDec; used to build the "0.000" masks.
    ''' </summary>
    Public Function gFunCheckDec(ByVal vValor As Object, ByVal vMaxDec As Integer, ByVal vMinDec As Integer) As Integer
        Dim vTexto As String = Trim(Str(CDec(IIf(IsDBNull(vValor) Or vValor Is Nothing, 0, vValor))))
        Dim vDec As Integer = 0
        Dim vPos As Integer = InStr(vTexto, ".")

        If vPos > 0 Then vDec = Len(Mid(vTexto, vPos + 1).TrimEnd("0"c))
        If vDec > vMaxDec Then vDec = vMaxDec
        If vDec < vMinDec Then vDec = vMinDec
        Return vDec
    End Function

    ''' <summary>
    ''' A number as XML text: "." as decimal separator, no leading blank.
    ''' </summary>
    Public Function gFunStr(ByVal vValor As Object) As String
        If vValor Is Nothing OrElse IsDBNull(vValor) Then vValor = 0
        Return Trim(Str(vValor))
    End Function

    ''' <summary>
    ''' vQtd copies of the character vCar ("0", 3 gives "000").
    ''' </summary>
    Public Function gFunString(ByVal vCar As String, ByVal vQtd As Integer) As String
        If vQtd <= 0 Or vCar = "" Then Return ""
        Return StrDup(vQtd, vCar)
    End Function

    ''' <summary>
    ''' Folder part of a file name ("C:\NFe\a.xml" gives "C:\NFe"); "" when it has none.
    ''' </summary>
    Public Function gFunGetPathName(ByVal vFile As String, Optional ByRef vFileName As String = "") As String
        Dim vInd As Integer

        vFile = Trim(vFile & "")
        For vInd = Len(vFile) To 1 Step -1
            If InStr("\/:", Mid(vFile, vInd, 1)) > 0 Then
                vFileName = Mid(vFile, vInd + 1)
                Return Mid(vFile, 1, vInd - 1)
            End If
        Next vInd
        Return ""
    End Function

    '-----------------------------------------------------------------------
    ' Arquivo INI (kernel32 WritePrivateProfileString)
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' Writes Key=Value in [Section] of an INI file, creating the file, the section or the key as
    ''' needed. Returns 1, or 0 when the file can't be written.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Dim vLinhas As New List(Of String)
        Dim vSecao As Integer = -1
        Dim vFimSecao As Integer
        Dim vInd As Integer

        Try
            If IO.File.Exists(lpFileName) Then vLinhas.AddRange(IO.File.ReadAllLines(lpFileName))

            For vInd = 0 To vLinhas.Count - 1
                If String.Compare(Trim(vLinhas(vInd)), "[" & lpAppName & "]", True) = 0 Then vSecao = vInd : Exit For
            Next
            If vSecao = -1 Then
                vLinhas.Add("[" & lpAppName & "]")
                vSecao = vLinhas.Count - 1
            End If

            vFimSecao = vLinhas.Count
            For vInd = vSecao + 1 To vLinhas.Count - 1
                If Left(Trim(vLinhas(vInd)), 1) = "[" Then vFimSecao = vInd : Exit For
                If InStr(vLinhas(vInd), "=") > 0 AndAlso String.Compare(Trim(Left(vLinhas(vInd), InStr(vLinhas(vInd), "=") - 1)), lpKeyName, True) = 0 Then
                    vLinhas(vInd) = lpKeyName & "=" & lpString
                    vFimSecao = -1
                    Exit For
                End If
            Next
            If vFimSecao <> -1 Then vLinhas.Insert(vFimSecao, lpKeyName & "=" & lpString)

            IO.File.WriteAllLines(lpFileName, vLinhas.ToArray)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
