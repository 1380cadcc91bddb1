Option Compare Text

Module modImpXML

    ''' <summary>
    ''' Reads a sale NFe XML from vFileName and writes it to the database over one connection. It
    ''' finds the issuing company by the emit CNPJ and adds the customer if missing. It inserts the
    ''' note header once per access key, then the receivables, fiscal classes, products, items and
    ''' header totals. It returns True on success, or False with vMSGErro filled; each failure path
    ''' closes the connection before returning. Most inserts are guarded by IF NOT EXISTS, and later
    ''' steps find rows by access key, so a second run on the same file skips rows already written.
    ''' </summary>
    Public Function mSubImportaNFeVenda(ByRef vFileName As String, ByRef vMSGErro As String)
        'Importa arquivos no layout XML da NFe de Venda
        Dim vPerMVA As Single
        ' lNode is reused as a cursor over the document: each section reassigns it from a fresh
        ' GetElementsByTagName or gFunRetXML lookup, so at any point its value depends on the last
        ' reassignment above.
        Dim lNode As Xml.XmlNode
        Dim lXML As Xml.XmlDocument
        Dim vChaveAcesso As String = ""
        Dim vTipDoc As Integer = 0
        ' The customer's CPF or CNPJ. When it is empty, every later customer lookup in this
        ' function matches on RazSoc instead.
        Dim vCodCgcCpf As String = ""
        Dim vNomCli As String
        Dim vVersaoXML As String
        Dim vDtaEmissao As String
        Dim vQuery As String = ""
        Dim vSQL As String = ""
        ' Destination state read from enderDest. The item loop uses it to decide whether an MVA
        ' row is recorded in SysClasEst.
        Dim vUFDest As String = ""
        Dim lReader As SqlClient.SqlDataReader = Nothing
        ' Receives SeqReg of the matched company row, or the constant 1 in per-store mode. It is
        ' written as SeqEmp in every table below.
        Dim vIDNota As Integer
        ' Receives SeqCtaPri, or CodLoj in per-store mode. It is written as CodLoj in every table
        ' below.
        Dim vIDLoja As Integer
        ' Set to 0 or 1 from whether dest carries a CPF or a CNPJ, then forced to 0 when dest has
        ' no IE.
        Dim vFlaModoVenda As Integer = 0
        ' Kept as text. Comparing it with the number 1 below converts it numerically, so the
        ' setting "1" switches the company lookup to SysEmpresa_loja.
        Dim vFlaTiara As String
        ' Parameter values for the statement being built. mFunPar appends to this list and returns
        ' the matching @p name, so the list is cleared before each new statement and passed with
        ' that statement to gSubOpenDynaset or gFunExeSQL.
        Dim lPar As New List(Of Object)

        'Verifica se a empresa é cadastrada por loja
        vFlaTiara = gFunPegaParametro("gParFlaTiara", "0")

        'Lê o arquivo XML montado
        '------------------------------------------------
        lXML = New Xml.XmlDocument
        ' The file is loaded before any connection is opened, so a malformed file raises from Load
        ' while there is still nothing to close.
        lXML.Load(vFileName)
        '------------------------------------------------

        Dim vConex As New SqlClient.SqlConnection
        Try
            ' A new connection from gConnectSys replaces the one created on the Dim line. If
            ' opening fails, the exception text becomes vMSGErro and False is returned.
            vConex = New SqlClient.SqlConnection(gConnectSys)
            vConex.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            Return False
        End Try

        vChaveAcesso = ""
        vTipDoc = 0
        vCodCgcCpf = ""

        'Busca Dados da Empresa
        lNode = lXML.GetElementsByTagName("emit").Item(0)
        ' CNPJ of the issuer. For a sale the issuer must be one of the registered companies, which
        ' the lookup below enforces.
        Dim vCNPJEmp As String = gFunRetText(lNode, "CNPJ")

        ' The per-store query returns the constant 1 as SeqReg and CodLoj under the alias
        ' SeqCtaPri, so the reading code below works the same for both tables.
        If vFlaTiara = 1 Then
            vQuery = "SELECT 1 AS SeqReg, CodLoj AS SeqCtaPri FROM SysEmpresa_loja WHERE DocCGC = " & mFunPar(lPar, vCNPJEmp) & " "
        Else
            vQuery = "SELECT SeqReg, SeqCtaPri FROM SysEmpresa WHERE DocCGC = " & mFunPar(lPar, vCNPJEmp) & " "
        End If
        ' gSubOpenDynaset returning False means the query could not run. A query that runs but
        ' finds no row is the divergence case in the Else below.
        If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
            If lReader.Read Then
                vIDNota = gFunMostra(lReader, "SeqReg", 0)
                vIDLoja = gFunMostra(lReader, "SeqCtaPri", 0)
            Else
                ' No company has the issuer's CNPJ, so the file is rejected before anything is
                ' written.
                vMSGErro = "CNPJ [" & vCNPJEmp & "] Divergente do CNPJ do Emissor"
                vConex.Close()
                Return False
            End If
            lReader.Close()
        Else
            vMSGErro = vMSGErro
            vConex.Close()
            Return False
        End If

        'Busca Chave de Acesso NFe
        '------------------------------------------------
        lNode = lXML.GetElementsByTagName("infNFe").Item(0)
        vChaveAcesso = mFunRetAtribute(lNode, "Id")
        ' The Id attribute carries a three-character prefix ahead of the key. Mid(...,4) keeps
        ' everything from the fourth character on, and that remainder is stored as ChaveAcesso and
        ' used in every later duplicate check.
        vChaveAcesso = Mid(vChaveAcesso, 4)
        ' The layout version is compared as text under Option Compare Text. For example, "4.00" >=
        ' "3.10" is True and "2.00" >= "3.10" is False, which selects the dh* tags versus the d*
        ' tags below.
        vVersaoXML = mFunRetAtribute(lNode, "versao")
        '------------------------------------------------

        'Buscar dados do destinatario
        '------------------------------------------------
        lNode = lXML.GetElementsByTagName("dest").Item(0)

        ' A dest with a CPF is mode 0; otherwise its CNPJ is used and the mode is 1. With neither
        ' tag, vCodCgcCpf is empty and the customer is matched by name.
        If gFunRetText(lNode, "CPF") <> "" Then
            vCodCgcCpf = gFunRetText(lNode, "CPF")
            vFlaModoVenda = 0  'Pessoa Física
        Else
            vCodCgcCpf = gFunRetText(lNode, "CNPJ")
            vFlaModoVenda = 1  'Pessoa Jurídica
        End If

        vNomCli = gFunRetText(lNode, "xNome")

        vSQL = ""
        lPar.Clear()
        ' Each customer field is appended as "name = value;" followed by vbNullChar. The whole
        ' string goes to gFunInsertUpdate2 below, where mode 0 produces the INSERT part.
        vSQL &= "CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & ";" & vbNullChar
        ' NomCli takes at most the first 50 characters, while RazSoc on the next line receives the
        ' full name.
        vSQL &= "NomCli = " & mFunPar(lPar, Mid(vNomCli, 1, 50)) & ";" & vbNullChar
        vSQL &= "RazSoc = " & mFunPar(lPar, vNomCli) & ";" & vbNullChar
        ' IE goes to CodReg. Suframa is added only when ISUF has text, so otherwise the column is
        ' left out of the insert.
        vSQL &= "CodReg = " & mFunPar(lPar, gFunRetText(lNode, "IE")) & ";" & vbNullChar
        If gFunRetText(lNode, "ISUF") <> "" Then
            vSQL &= "Suframa = " & mFunPar(lPar, gFunRetText(lNode, "ISUF")) & ";" & vbNullChar
        End If

        ' A buyer without an IE is set to mode 0 even when identified by CNPJ. For example, a CNPJ
        ' with an empty IE gives FlaModoVenda 0.
        If gFunRetText(lNode, "IE") = "" Then
            vFlaModoVenda = 0
        End If

        ' From here lNode is the enderDest child of dest, and the customer's address fields are
        ' read from it.
        lNode = gFunRetXML(lNode, "enderDest")

        ' Street names longer than 40 characters are split. The first 40 characters go to EndNom,
        ' and the remainder, a space and the number go to EndNum. A 45-character street with nro
        ' "12" gives EndNum = its last 5 characters & " 12".
        If Len(gFunRetText(lNode, "xLgr")) > 40 Then
            vSQL &= "EndNom = " & mFunPar(lPar, Mid(gFunRetText(lNode, "xLgr"), 1, 40)) & ";" & vbNullChar
            vSQL &= "EndNum = " & mFunPar(lPar, Mid(gFunRetText(lNode, "xLgr"), 41) & " " & gFunRetText(lNode, "nro")) & ";" & vbNullChar
        Else
            ' Shorter street names are trimmed, and the number alone goes to EndNum.
            vSQL &= "EndNom = " & mFunPar(lPar, Trim(gFunRetText(lNode, "xLgr"))) & ";" & vbNullChar
            vSQL &= "EndNum = " & mFunPar(lPar, gFunRetText(lNode, "nro")) & ";" & vbNullChar
        End If
        vSQL &= "EndBai = " & mFunPar(lPar, gFunRetText(lNode, "xBairro")) & ";" & vbNullChar
        vSQL &= "EndCid = " & mFunPar(lPar, gFunRetText(lNode, "xMun")) & ";" & vbNullChar
        vSQL &= "EndUF  = " & mFunPar(lPar, gFunRetText(lNode, "UF")) & ";" & vbNullChar
        vSQL &= "EndCEP = " & mFunPar(lPar, gFunRetText(lNode, "CEP")) & ";" & vbNullChar
        ' Country name and code are written only when cPais differs from "1058"; otherwise both
        ' columns are left out of the insert.
        If gFunRetText(lNode, "cPais") <> "1058" Then
            vSQL &= "EndPai = " & mFunPar(lPar, gFunRetText(lNode, "xPais")) & ";" & vbNullChar
            vSQL &= "CodPais = " & mFunPar(lPar, gFunRetText(lNode, "cPais")) & ";" & vbNullChar
        End If
        vSQL &= "NumTel = " & mFunPar(lPar, gFunRetText(lNode, "fone")) & ";" & vbNullChar
        ' The destination state is kept for the item loop, where a non-empty value other than "EX"
        ' enables the SysClasEst insert.
        vUFDest = gFunRetText(lNode, "UF")

        vQuery = ""
        ' The customer row is inserted only if none exists with the same document, or with the
        ' same RazSoc when dest has no CPF or CNPJ. This function never updates an existing
        ' customer from the file.
        If vCodCgcCpf = "" Then
            vQuery &= "IF NOT EXISTS (SELECT * FROM StCliente WHERE RazSoc = " & mFunPar(lPar, vNomCli) & ") "
        Else
            vQuery &= "IF NOT EXISTS (SELECT * FROM StCliente WHERE CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & ") "
        End If
        ' One lPar binds the whole batch. The field values got their @p numbers while vSQL was
        ' built, and the IF NOT EXISTS value got the next number even though it comes earlier in
        ' the text: numbers follow the order of mFunPar calls, not position.
        vQuery &= "INSERT INTO StCliente " & gFunInsertUpdate2(vSQL, 0)
        'Aqui inclui todos campos do XML
        If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
            ' The customer step is the first write, so a failure here leaves the database
            ' untouched by this call.
            vMSGErro = "Importa XML (StCliente) " & vMSGErro
            vConex.Close()
            Return False
        End If


        ' lNode currently points at enderDest, so it is rebased on infNFe before the header fields
        ' are read from its ide child.
        lNode = lXML.GetElementsByTagName("infNFe").Item(0)

        If Not lNode Is Nothing Then

            lNode = gFunRetXML(lNode, "ide")

            ' The raw emission text is kept for later use as the due date of receivables that have
            ' no dVenc.
            vDtaEmissao = gFunRetText(lNode, IIf(vVersaoXML >= "3.10", "dhEmi", "dEmi"))

            vSQL = ""
            lPar.Clear()
            ' Numbers written with Str use a dot as the decimal separator and get a leading space
            ' when non-negative, e.g. Str(3) = " 3".
            vSQL &= "SeqEmp = " & Str(vIDNota) & " ;" & vbNullChar
            vSQL &= "CodLoj = " & Str(vIDLoja) & " ;" & vbNullChar
            ' @CodMov and, further down, @SeqCli are not mFunPar names. They are T-SQL variables
            ' declared in the batch built below, so the server computes their values at insert
            ' time.
            vSQL &= "CodMov = @CodMov ;" & vbNullChar
            vSQL &= "SeqAlt = 0 ;" & vbNullChar
            ' The note number is padded to six digits: "123" becomes "000123", and a longer number
            ' keeps all its digits.
            vSQL &= "CodNot = '" & Format(Val(gFunRetText(lNode, "nNF")), "000000") & "' ;" & vbNullChar
            vSQL &= "ChaveAcesso = " & mFunPar(lPar, vChaveAcesso) & " ;" & vbNullChar
            ' A series of 0, or a missing series, is stored as empty; otherwise it is stored as
            ' three digits, e.g. "1" becomes "001".
            If Val(gFunRetText(lNode, "serie")) = 0 Then
                vSQL &= "CodSerie = '' ;" & vbNullChar
            Else
                vSQL &= "CodSerie = '" & Format(Val(gFunRetText(lNode, "serie")), "000") & "' ;" & vbNullChar
            End If
            vSQL &= "cNF = " & mFunPar(lPar, gFunRetText(lNode, "cNF")) & " ;" & vbNullChar
            vSQL &= "NatOperacao = " & mFunPar(lPar, gFunRetText(lNode, "natOp")) & " ;" & vbNullChar
            ' Layouts 3.10 and later read the date-time tags dhEmi and dhSaiEnt and also record
            ' IndPres. Older layouts read the date-only tags and store no departure time.
            If vVersaoXML >= "3.10" Then
                vSQL &= "IndPres = " & mFunPar(lPar, gFunRetText(lNode, "indPres")) & "  ;" & vbNullChar
                ' DateValue keeps only the date part, which is formatted as yyyyMMdd for the SQL
                ' text.
                vSQL &= "DtaEnt = '" & Format(DateValue(gFunRetText(lNode, "dhEmi")), "yyyyMMdd") & " ' ;" & vbNullChar
                If gFunRetText(lNode, "dhSaiEnt") <> "" Then
                    vSQL &= "DtaSai = '" & Format(DateValue(gFunRetText(lNode, "dhSaiEnt")), "yyyyMMdd") & " ' ;" & vbNullChar
                    vSQL &= "HorSai = '" & Format(TimeValue(gFunRetText(lNode, "dhSaiEnt")), "HH:mm") & " ' ;" & vbNullChar
                End If
            Else
                vSQL &= "DtaEnt = '" & Format(DateValue(gFunRetText(lNode, "dEmi")), "yyyyMMdd") & " ' ;" & vbNullChar
                If gFunRetText(lNode, "dSaiEnt") <> "" Then
                    vSQL &= "DtaSai = '" & Format(DateValue(gFunRetText(lNode, "dSaiEnt")), "yyyyMMdd") & " ' ;" & vbNullChar
                End If
            End If
            ' tpNF "0" is stored as TipNot '1', and any other value is stored as '0'.
            If gFunRetText(lNode, "tpNF") = "0" Then
                vSQL &= "TipNot = '1' ;" & vbNullChar
            Else
                vSQL &= "TipNot = '0' ;" & vbNullChar
            End If
            vSQL &= "FlaNFComp = 0 ;" & vbNullChar
            ' Trim on the integer turns it into text, so the mode goes in unquoted as 0 or 1.
            vSQL &= "FlaModoVenda = " & Trim(vFlaModoVenda) & " ;" & vbNullChar
            vSQL &= "CodPed = '' ;" & vbNullChar
            vSQL &= "CfoOpr = '' ;" & vbNullChar
            vSQL &= "SeqVend = 0 ;" & vbNullChar
            ' @SeqCli is filled in the batch below from the customer row inserted or found
            ' earlier.
            vSQL &= "SeqCli = @SeqCli ;" & vbNullChar
            vSQL &= "SeqLojDest = 1 ;" & vbNullChar


            'Informação da Contingencia
            If gFunRetText(lNode, "dhCont") <> "" Then
                vSQL &= "ContxJust = " & mFunPar(lPar, gFunRetText(lNode, "xJust")) & " ;" & vbNullChar
                ' The contingency timestamp is stored as the date in yyyyMMdd followed by the time
                ' in "HH:mm.ss" form.
                vSQL &= "ContdhCont = '" & Format(DateValue(gFunRetText(lNode, "dhCont")), "yyyyMMdd") & " " & Format(TimeValue(gFunRetText(lNode, "dhCont")), "HH:mm.ss") & "' ;" & vbNullChar
            End If

            'Informação do local de entrega e Retirada
            '-----------------------------------------
            lNode = lXML.GetElementsByTagName("infNFe").Item(0)

            ' Delivery and pickup are alternatives. If entrega exists, FlaRetira is 0 and lNode
            ' stays on entrega. Otherwise retirada is tried: FlaRetira is 1 when it is present,
            ' and lNode ends on retirada or Nothing.
            lNode = gFunRetXML(lNode, "entrega")
            If lNode Is Nothing Then
                'Caso não exista a entrega pode haver a retirada
                lNode = lXML.GetElementsByTagName("infNFe").Item(0)
                lNode = gFunRetXML(lNode, "retirada")
                If lNode Is Nothing Then
                    vSQL &= "FlaRetira = 0 ;" & vbNullChar
                Else
                    vSQL &= "FlaRetira = 1 ;" & vbNullChar
                End If
            Else
                vSQL &= "FlaRetira = 0 ;" & vbNullChar
            End If


            ' Whichever of entrega or retirada was found fills the same *PEnt columns, with CNPJ
            ' taking precedence over CPF.
            If Not lNode Is Nothing Then
                If gFunRetText(lNode, "CNPJ") <> "" Then
                    vSQL &= "CodCgcCpfPEnt = " & mFunPar(lPar, gFunRetText(lNode, "CNPJ")) & " ;" & vbNullChar
                ElseIf gFunRetText(lNode, "CPF") <> "" Then
                    vSQL &= "CodCgcCpfPEnt = " & mFunPar(lPar, gFunRetText(lNode, "CPF")) & " ;" & vbNullChar
                End If
                vSQL &= "EndNomPEnt = " & mFunPar(lPar, gFunRetText(lNode, "xLgr")) & " ;" & vbNullChar
                vSQL &= "EndNumPEnt = " & mFunPar(lPar, gFunRetText(lNode, "nro")) & " ;" & vbNullChar
                vSQL &= "EndBaiPEnt = " & mFunPar(lPar, gFunRetText(lNode, "xBairro")) & " ;" & vbNullChar
                vSQL &= "EndCidPEnt = " & mFunPar(lPar, gFunRetText(lNode, "xMun")) & " ;" & vbNullChar
                vSQL &= "EndUFPEnt = " & mFunPar(lPar, gFunRetText(lNode, "UF")) & " ;" & vbNullChar

            End If

            'Busca Valores Totais da Nota
            lNode = lXML.GetElementsByTagName("total").Item(0)

            ' Note totals come from total/ICMSTot. Each is parsed with Val, so a missing tag gives
            ' 0. Str writes the value with a dot, e.g. "1500.50" becomes " 1500.5".
            lNode = gFunRetXML(lNode, "ICMSTot")

            vSQL &= "VlrBaseICM = " & Str(Val(gFunRetText(lNode, "vBC"))) & " ;" & vbNullChar
            vSQL &= "VlrICMS = " & Str(Val(gFunRetText(lNode, "vICMS"))) & " ;" & vbNullChar
            vSQL &= "VlrBaseICMSSub = " & Str(Val(gFunRetText(lNode, "vBCST"))) & " ;" & vbNullChar
            vSQL &= "VlrICMSSub = " & Str(Val(gFunRetText(lNode, "vST"))) & " ;" & vbNullChar
            vSQL &= "VlrBruVenda = " & Str(Val(gFunRetText(lNode, "vProd"))) & " ;" & vbNullChar
            vSQL &= "VlrFrete = " & Str(Val(gFunRetText(lNode, "vFrete"))) & " ;" & vbNullChar
            vSQL &= "VlrSeguro = " & Str(Val(gFunRetText(lNode, "vSeg"))) & " ;" & vbNullChar
            vSQL &= "VlrDesc = " & Str(Val(gFunRetText(lNode, "vDesc"))) & " ;" & vbNullChar
            vSQL &= "VlrIPI = " & Str(Val(gFunRetText(lNode, "vIPI"))) & " ;" & vbNullChar
            vSQL &= "VlrOutros = " & Str(Val(gFunRetText(lNode, "vOutro"))) & " ;" & vbNullChar
            vSQL &= "VlrTotal = " & Str(Val(gFunRetText(lNode, "vNF"))) & " ;" & vbNullChar

            ' Columns with no counterpart in the XML are written as fixed zeros.
            vSQL &= "VlrISS = 0 ;" & vbNullChar
            vSQL &= "VlrCusto = 0 ;" & vbNullChar
            vSQL &= "FlaExporta = 0 ;" & vbNullChar
            vSQL &= "VlrPerFin = 0 ;" & vbNullChar
            vSQL &= "VlrAcrDesFin = 0 ;" & vbNullChar


            'Grava os itens do Transporte
            lNode = lXML.GetElementsByTagName("transp").Item(0)
            ' modFrete "0" gives FreCta '1', and any other value, including a missing tag, gives
            ' '2'.
            If gFunRetText(lNode, "modFrete") = "0" Then
                vSQL &= "FreCta = '1' ;" & vbNullChar
            Else
                vSQL &= "FreCta = '2' ;" & vbNullChar
            End If

            lNode = gFunRetXML(lNode, "transporta")
            If Not lNode Is Nothing Then
                ' The carrier document is CNPJ and CPF concatenated, so whichever tag exists
                ' supplies the value.
                vSQL &= "FreCGCCPF = " & mFunPar(lPar, gFunRetText(lNode, "CNPJ") & gFunRetText(lNode, "CPF")) & " ;" & vbNullChar
                ' FreNom is capped at 50 characters and FreEndNom at 40, while FreRazSoc receives
                ' the full name.
                vSQL &= "FreNom = " & mFunPar(lPar, Mid(gFunRetText(lNode, "xNome"), 1, 50)) & " ;" & vbNullChar
                vSQL &= "FreIE = " & mFunPar(lPar, gFunRetText(lNode, "IE")) & " ;" & vbNullChar
                vSQL &= "FreRazSoc = " & mFunPar(lPar, gFunRetText(lNode, "xNome")) & " ;" & vbNullChar
                vSQL &= "FreEndNom = " & mFunPar(lPar, Mid(gFunRetText(lNode, "xEnder"), 1, 40)) & " ;" & vbNullChar
                vSQL &= "FreEndMun = " & mFunPar(lPar, gFunRetText(lNode, "xMun")) & " ;" & vbNullChar
                vSQL &= "FreEndUF = " & mFunPar(lPar, gFunRetText(lNode, "UF")) & " ;" & vbNullChar
            End If
            '-----------------------------------------

            'Grava os itens da Placa
            lNode = lXML.GetElementsByTagName("transp").Item(0)
            lNode = gFunRetXML(lNode, "veicTransp")
            If Not lNode Is Nothing Then
                vSQL &= "FrePlaca = " & mFunPar(lPar, gFunRetText(lNode, "placa")) & " ;" & vbNullChar
                vSQL &= "FreUfPlaca = " & mFunPar(lPar, gFunRetText(lNode, "UF")) & " ;" & vbNullChar
            End If
            '-----------------------------------------

            'Grava os itens do Volume
            lNode = lXML.GetElementsByTagName("transp").Item(0)
            ' Only the first vol node is read, and its text fields are capped at 30 characters.
            lNode = gFunRetXML(lNode, "vol")
            If Not lNode Is Nothing Then
                vSQL &= "FreQtd = " & Str(Val(gFunRetText(lNode, "qVol"))) & " ;" & vbNullChar
                vSQL &= "FreEsp = " & mFunPar(lPar, Mid(gFunRetText(lNode, "esp"), 1, 30)) & " ;" & vbNullChar
                vSQL &= "FreMarca = " & mFunPar(lPar, Mid(gFunRetText(lNode, "marca"), 1, 30)) & " ;" & vbNullChar
                vSQL &= "FreNum = " & mFunPar(lPar, Mid(gFunRetText(lNode, "nVol"), 1, 30)) & " ;" & vbNullChar
                vSQL &= "PesLiq = " & Str(Val(gFunRetText(lNode, "pesoL"))) & " ;" & vbNullChar
                vSQL &= "PesBru = " & Str(Val(gFunRetText(lNode, "pesoB"))) & " ;" & vbNullChar
            End If
            '-----------------------------------------

            'Grava a Observação
            lNode = lXML.GetElementsByTagName("infAdic").Item(0)
            ' infAdic is optional; without it, ObsNota is left out of the insert.
            If Not lNode Is Nothing Then
                vSQL &= "ObsNota = " & mFunPar(lPar, gFunRetText(lNode, "infCpl")) & " ;" & vbNullChar
            End If

            'Grava informação do protocolo de autorizacao de uso
            lNode = lXML.GetElementsByTagName("infProt").Item(0)
            ' StatusNFE is fixed at 99 for imported notes. MotivoNFE joins cStat and xMotivo with
            ' a hyphen, as cStat-xMotivo.
            vSQL &= "StatusNFE = 99 ;" & vbNullChar
            vSQL &= "MotivoNFE = " & mFunPar(lPar, gFunRetText(lNode, "cStat") & "-" & gFunRetText(lNode, "xMotivo")) & " ;" & vbNullChar
            vSQL &= "vnProt = " & mFunPar(lPar, gFunRetText(lNode, "nProt")) & " ;" & vbNullChar
            vSQL &= "digVal = " & mFunPar(lPar, gFunRetText(lNode, "digVal")) & " ;" & vbNullChar
            ' dhRecbto is split with DateValue and TimeValue and stored as "yyyyMMdd HH:mm.ss".
            vSQL &= "dhRecbto = '" & Format(DateValue(gFunRetText(lNode, "dhRecbto")), "yyyyMMdd") & " " & Format(TimeValue(gFunRetText(lNode, "dhRecbto")), "HH:mm.ss") & "' ;" & vbNullChar
            vSQL &= "versaoXML = " & mFunPar(lPar, vVersaoXML) & " ;" & vbNullChar

            ' getdate() is written unquoted, so the server's clock stamps both columns.
            vSQL &= "DtaEdt = getdate() ;" & vbNullChar
            vSQL &= "DtaAdi = getdate() ;" & vbNullChar
            vSQL &= "CodGrpDB = 'D8' ;" & vbNullChar


            vQuery = ""
            ' The header insert is skipped when a note with this access key already exists.
            ' Re-importing the same file therefore keeps the first row and its CodMov.
            vQuery &= "IF NOT EXISTS (SELECT * FROM StMovNotaVda WHERE ChaveAcesso = " & mFunPar(lPar, vChaveAcesso) & " ) "
            vQuery &= "   BEGIN "
            vQuery &= "   DECLARE @CodMov int "
            vQuery &= "   DECLARE @SeqCli int "
            ' CodMov is the next number within the company and store: the highest existing CodMov
            ' plus 1. COALESCE gives 1 when the pair has no notes yet, and an existing maximum of
            ' 41 gives 42.
            vQuery &= "   SELECT @CodMov = MAX(CodMov) FROM StMovNotaVda WHERE SeqEmp = " & Str(vIDNota) & " AND CodLoj = " & Str(vIDLoja) & " "
            vQuery &= "   SELECT @CodMov = COALESCE(@CodMov,0) + 1 "
            ' The same customer key rule as the customer insert is used, so @SeqCli matches the
            ' row created or found above.
            If vCodCgcCpf = "" Then
                vQuery &= "  SELECT @SeqCli = SeqReg FROM StCliente WHERE RazSoc = " & mFunPar(lPar, vNomCli) & " "
            Else
                vQuery &= "  SELECT @SeqCli = SeqReg FROM StCliente WHERE CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & " "
            End If
            vQuery &= "   INSERT INTO StMovNotaVda " & gFunInsertUpdate2(vSQL, 0)
            vQuery &= "   END "
            ' The batch runs as one command. The DECLAREs and the INSERT share scope, which is why
            ' the field list can refer to @CodMov and @SeqCli.
            If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                vMSGErro = "Importa XML (StCliente) " & vMSGErro
                vConex.Close()
                Return False
            End If


            'Grava informação do movimento de venda
            '********************************************
            Dim SeqRegMov As Integer = 0
            Dim CodMov As Integer = 0

            ' The header is read back by access key to get its SeqReg and CodMov, whether it was
            ' inserted now or on an earlier run. lPar is not cleared, so the key becomes the next
            ' @p number and the earlier values are bound as well.
            vQuery = "SELECT SeqReg, CodMov FROM StMovNotaVda WHERE ChaveAcesso = " & mFunPar(lPar, vChaveAcesso) & " "
            If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                ' Without a matching row, both values stay 0 and the receivable and item sections
                ' below are skipped.
                If lReader.Read Then
                    SeqRegMov = gFunMostra(lReader, "SeqReg", 0)
                    CodMov = gFunMostra(lReader, "CodMov", 0)
                End If
                lReader.Close()
            End If

            'Envia os dados do XML para a Base de dados
            mSubGravaXMLAut(SeqRegMov, vFileName)

            ' mSubGravaXMLAut was called just above as a statement, with SeqRegMov even when it is
            ' 0. Everything below needs both SeqRegMov and CodMov to be non-zero.
            If SeqRegMov <> 0 And CodMov <> 0 Then

                'Busca os dados de duplicata
                Dim lNodeCobr As Xml.XmlNode = lXML.GetElementsByTagName("cobr").Item(0)
                ' cobr is optional; without it, no receivables are written and VlrFatura is left
                ' as it was.
                If Not lNodeCobr Is Nothing Then

                    ' Running sum of the amounts written below, stored afterwards as the note's
                    ' VlrFatura.
                    Dim vValFatura As Double = 0

                    '*********************************************
                    'Grava as Faturas/Cobrancas em FinOprRecCobr
                    '*********************************************
                    For vdup As Integer = 0 To lNodeCobr.ChildNodes.Count - 1
                        ' Only fat and dup children are processed, but vdup counts every child of
                        ' cobr. CodSeq is therefore the child's position: fat, dup, dup give
                        ' CodSeq 0, 1, 2.
                        If lNodeCobr.ChildNodes(vdup).Name = "dup" Or lNodeCobr.ChildNodes(vdup).Name = "fat" Then

                            lNode = lNodeCobr.ChildNodes(vdup)
                            vSQL = ""
                            lPar.Clear()
                            vSQL &= "SeqEmp = " & Str(vIDNota) & " ;" & vbNullChar
                            vSQL &= "CodLoj = " & Str(vIDLoja) & " ;" & vbNullChar
                            ' CodRec ties each receivable to the note: "NF" plus SeqRegMov padded
                            ' to 8 digits, e.g. 1234 becomes "NF00001234".
                            vSQL &= "CodRec = 'NF" & Format(SeqRegMov, "00000000") & "' ;" & vbNullChar
                            vSQL &= "CodSeq = " & Str(vdup) & " ;" & vbNullChar

                            If lNodeCobr.ChildNodes(vdup).Name = "dup" Then 'Duplicata

                                vSQL &= "SeuNum = " & mFunPar(lPar, gFunRetText(lNode, "nDup")) & " ;" & vbNullChar

                                ' A duplicate without dVenc falls due on the emission date.
                                If gFunRetText(lNode, "dVenc") = "" Then
                                    vSQL &= "Data   = '" & Format(DateValue(vDtaEmissao), "yyyyMMdd") & "' ;" & vbNullChar
                                Else
                                    vSQL &= "Data   = '" & Format(DateValue(gFunRetText(lNode, "dVenc")), "yyyyMMdd") & "' ;" & vbNullChar
                                End If

                                vSQL &= "Valor = " & Str(Val(gFunRetText(lNode, "vDup"))) & " ;" & vbNullChar

                                ' dup and fat amounts are added to the same total. For example,
                                ' two dup of 150 with no fat give VlrFatura 300.
                                vValFatura += Val(gFunRetText(lNode, "vDup"))

                            ElseIf lNodeCobr.ChildNodes(vdup).Name = "fat" Then  'Fatura

                                vSQL &= "SeuNum = " & mFunPar(lPar, gFunRetText(lNode, "nFat")) & " ;" & vbNullChar

                                ' A fat row uses the emission date in every case.
                                vSQL &= "Data   = '" & Format(DateValue(vDtaEmissao), "yyyyMMdd") & "' ;" & vbNullChar

                                vSQL &= "Valor = " & Str(Val(gFunRetText(lNode, "vLiq"))) & " ;" & vbNullChar

                                vValFatura += Val(gFunRetText(lNode, "vLiq"))

                            End If

                            ' This @SeqCli is a separate variable declared in the receivable's own
                            ' batch, looked up again by the same customer key.
                            vSQL &= "CodCli = @SeqCli ;" & vbNullChar
                            vSQL &= "FlaTipo = 2 ;" & vbNullChar

                            vQuery = ""
                            ' The receivable key is company, store, CodRec and CodSeq, so a second
                            ' run skips rows already written.
                            vQuery &= "IF NOT EXISTS (SELECT * FROM FinOprRecCobr WHERE SeqEmp = " & Str(vIDNota) & " AND CodLoj = " & Str(vIDLoja) & " AND CodRec = 'NF" & Format(SeqRegMov, "00000000") & "' AND CodSeq = " & Str(vdup) & " ) "
                            vQuery &= "   BEGIN "
                            vQuery &= "   DECLARE @SeqCli int "
                            If vCodCgcCpf = "" Then
                                vQuery &= "  SELECT @SeqCli = SeqReg FROM StCliente WHERE RazSoc = " & mFunPar(lPar, vNomCli) & " "
                            Else
                                vQuery &= "  SELECT @SeqCli = SeqReg FROM StCliente WHERE CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & " "
                            End If
                            vQuery &= "   INSERT INTO FinOprRecCobr " & gFunInsertUpdate2(vSQL, 0)
                            vQuery &= "   END "
                            If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                                vMSGErro = "Importa XML (FinOprRecCobr) " & vMSGErro
                                vConex.Close()
                                Return False
                            End If

                        End If
                    Next

                    ' VlrFatura is overwritten with this run's sum each time the function runs.
                    vQuery = "UPDATE StMovNotaVda SET VlrFatura = " & Str(vValFatura) & " WHERE SeqReg = " & Trim(SeqRegMov) & " "
                    If Not gFunExeSQL(vConex, vQuery, True, vMSGErro) Then
                        vMSGErro = "Importa XML (StMovNotaVda2) " & vMSGErro
                        vConex.Close()
                        Return False
                    End If
                End If

                '**********************************************************
                'GRAVA ITENS DE VENDA STMOVITEMVDA
                '**********************************************************

                Dim vNCM As String = ""
                Dim vCFOP As String = ""
                ' vCST is declared outside the loop, so an item whose ICMS group has neither CST
                ' nor CSOSN reuses the previous item's code.
                Dim vCST As String = ""
                Dim vOrigem As String = ""

                ' These accumulate across the det loop and are written to the header after it:
                ' vTotProduto sums item vProd, and vBaseSubCpa and vIcmsSubCpa sum the retained ST
                ' values.
                Dim vTotProduto As Double = 0
                Dim vBaseSubCpa As Double = 0
                Dim vIcmsSubCpa As Double = 0
                ' vAliICMSSN keeps only the last pCredSN seen, while vICMSSN is a sum.
                Dim vAliICMSSN As Single = 0
                Dim vICMSSN As Double = 0
                Dim vPerIPI As Single = 0

                ' Stays True until the first det has been fully processed. Header fields taken
                ' from a single item, CfoOpr and the import DI data, are written only while it is
                ' True.
                Dim vFlaNotaComplementar As Boolean = True

                Dim lNodeInfNFe As Xml.XmlNode = lXML.GetElementsByTagName("infNFe").Item(0)
                ' vdup is the child index within infNFe, not an item count. With children ide,
                ' emit, dest, det, det, the items get 3 and 4 in CodMatSeq, CodSeqInc and
                ' SeqOrdDoc.
                For vdup As Integer = 0 To lNodeInfNFe.ChildNodes.Count - 1
                    If lNodeInfNFe.ChildNodes(vdup).Name = "det" Then

                        'IPI e MVA de cada item
                        vPerIPI = 0
                        ' MVA and IPI are reset for each item, so one item's rates do not carry
                        ' into the next.
                        vPerMVA = 0

                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "prod")
                        vNCM = gFunRetText(lNode, "NCM")

                        'Busca os dados de imposto
                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "imposto")

                        lNode = gFunRetXML(lNode, "IPI")
                        If Not lNode Is Nothing Then

                            lNode = gFunRetXML(lNode, "IPITrib")

                            If Not lNode Is Nothing Then
                                ' Only the IPITrib group supplies pIPI; without it, vPerIPI stays
                                ' 0.
                                If gFunRetText(lNode, "pIPI") <> "" Then vPerIPI = Val(gFunRetText(lNode, "pIPI"))
                            End If

                        End If

                        'Inclui Classificacao Fiscal
                        If vNCM <> "" Then

                            If Len(vNCM) = 8 Then
                                ' An 8-digit NCM is dotted as 4.2.2, e.g. "84713012" becomes
                                ' "8471.30.12"; other lengths are used as they are. This form is
                                ' the key into SysClasFiscal.CodClasExt here and in the product
                                ' and item batches.
                                vNCM = Mid(vNCM, 1, 4) & "." & Mid(vNCM, 5, 2) & "." & Mid(vNCM, 7, 2)
                            End If

                            ' A fiscal class is created only when its external code is new. AliIPI
                            ' is written only when the IPI rate is non-zero.
                            vSQL = ""
                            lPar.Clear()
                            ' CodClas is the two-character code @dig1+@dig2 found by the loop in
                            ' the batch below.
                            vSQL &= "CodClas = @dig1+@dig2 ;" & vbNullChar
                            vSQL &= "CodClasExt = " & mFunPar(lPar, vNCM) & " ;" & vbNullChar
                            If vPerIPI <> 0 Then
                                vSQL &= "AliIPI = " & Str(vPerIPI) & " ;" & vbNullChar
                            End If

                            vQuery = ""
                            vQuery &= "IF NOT EXISTS (SELECT * FROM SysClasFiscal WHERE CodClasExt = " & mFunPar(lPar, vNCM) & ") "
                            vQuery &= "   BEGIN "
                            vQuery &= "   DECLARE @dig1 char(1) "
                            vQuery &= "   DECLARE @dig2 char(1) "
                            ' The search for a free code starts at "01". The second character runs
                            ' from "0" to "9"; after "9" it wraps to "0" and the first character
                            ' advances, through the digits and then from "A" onward by ASCII code.
                            ' So "09" is followed by "10", and "99" by "A0".
                            vQuery &= "   SELECT @dig1 = '0', @dig2 = '1' "
                            ' The loop stops at the first code not already in
                            ' SysClasFiscal.CodClas. The chosen code depends only on existing
                            ' codes, not on the NCM.
                            vQuery &= "   WHILE EXISTS (SELECT * FROM SysClasFiscal WHERE CodClas = @dig1 + @dig2) "
                            vQuery &= "      BEGIN "
                            vQuery &= "      IF @dig2 = '9' "
                            vQuery &= "         BEGIN "
                            vQuery &= "         SELECT @dig2 = '0' "
                            vQuery &= "         IF @dig1 = '9' "
                            vQuery &= "            SELECT @dig1 = 'A' "
                            vQuery &= "         ELSE "
                            vQuery &= "            SELECT @dig1 = char(ascii(@dig1)+1) "
                            vQuery &= "         END "
                            vQuery &= "      ELSE "
                            vQuery &= "         SELECT @dig2 = char(ascii(@dig2)+1) "
                            vQuery &= "      END "
                            vQuery &= "   INSERT INTO SysClasFiscal " & gFunInsertUpdate2(vSQL, 0)
                            vQuery &= "   END "
                            If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                                vMSGErro = "Importa XML (SysClasFiscal) " & vMSGErro
                                vConex.Close()
                                Return False
                            End If

                        End If
                        'Fim da Classificação Fiscal
                        '*******************************************************

                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "prod")

                        ' The supplier's product code, cut to 20 characters, is the product key
                        ' CodInt in every lookup below.
                        Dim vCodigoInterno As String = Mid(gFunRetText(lNode, "cProd"), 1, 20)

                        'Inclui cadastro de materiais
                        vSQL = ""
                        lPar.Clear()
                        ' @CodPrd and @CodFis are T-SQL variables set in the batch below.
                        vSQL &= "CodPrd = @CodPrd ;" & vbNullChar
                        ' The description is capped at 100 characters and the unit at 3.
                        ' Preco_Vend takes the taxable unit price vUnTrib.
                        vSQL &= "Descricao = " & mFunPar(lPar, Mid(gFunRetText(lNode, "xProd"), 1, 100)) & ";" & vbNullChar
                        vSQL &= "UN = " & mFunPar(lPar, Mid(gFunRetText(lNode, "uTrib"), 1, 3)) & ";" & vbNullChar
                        vSQL &= "Preco_Vend = " & Str(Val(gFunRetText(lNode, "vUnTrib"))) & ";" & vbNullChar
                        vSQL &= "DtPreco_Vend = getdate() ;" & vbNullChar
                        vSQL &= "DT_INC = getdate() ;" & vbNullChar
                        vSQL &= "PesoUnit = 0 ;" & vbNullChar
                        vSQL &= "CodInt = " & mFunPar(lPar, vCodigoInterno) & ";" & vbNullChar
                        vSQL &= "FlaInt = 0 ;" & vbNullChar
                        vSQL &= "ClasFis = @CodFis ;" & vbNullChar
                        vSQL &= "FlaNaoMov = 0 ;" & vbNullChar
                        vSQL &= "FlaComPreco = 0 ;" & vbNullChar

                        'Inclui CST
                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "imposto")
                        lNode = gFunRetXML(lNode, "ICMS")
                        ' The ICMS group holds one child whose element name varies with the tax
                        ' situation, and ChildNodes(0) takes it whatever its name. Every det is
                        ' expected to carry an ICMS group here.
                        lNode = lNode.ChildNodes(0)

                        If gFunRetText(lNode, "orig") <> "" Then
                            vOrigem = gFunRetText(lNode, "orig")
                        ElseIf gFunRetText(lNode, "Orig") <> "" Then
                            vOrigem = gFunRetText(lNode, "Orig")
                        End If
                        vOrigem = gFunRetText(lNode, "orig")

                        ' CST takes precedence; CSOSN is used only when CST is absent.
                        If gFunRetText(lNode, "CST") <> "" Then
                            vCST = gFunRetText(lNode, "CST")
                        ElseIf gFunRetText(lNode, "CSOSN") <> "" Then
                            vCST = gFunRetText(lNode, "CSOSN")
                        End If

                        ' SitTrib is set only for the listed codes, as origin followed by the
                        ' code, e.g. orig "0" with CSOSN "102" gives "0102". Any other code leaves
                        ' SitTrib empty.
                        If vCST = "00" Or vCST = "10" Or vCST = "20" Or vCST = "60" Or vCST = "101" Or vCST = "102" Or vCST = "201" Or vCST = "202" Or vCST = "500" Then
                            vSQL &= "SitTrib = " & mFunPar(lPar, vOrigem & vCST) & " ;" & vbNullChar
                        Else
                            vSQL &= "SitTrib = '' ;" & vbNullChar
                        End If

                        vQuery = ""
                        ' Products are matched by CodInt. A known product is not rewritten; only
                        ' its SitTrib may be filled by the UPDATE appended below.
                        vQuery &= "IF NOT EXISTS (SELECT * FROM StCadPro WHERE CodInt = " & mFunPar(lPar, vCodigoInterno) & ") "
                        vQuery &= "  BEGIN "
                        vQuery &= "  DECLARE @CodPrd char(10) "
                        vQuery &= "  DECLARE @CodFis char(2) "
                        ' A new CodPrd is the highest existing CodPrd cast to an integer plus 1 (0
                        ' plus 1 for an empty table), passed with 7 to dbo.gFunPreencheZero. MAX
                        ' runs over the char column, so the highest value is chosen by text order.
                        vQuery &= "  select @CodPrd = MAX(CodPrd) from StCadPro "
                        vQuery &= "  select @CodPrd = dbo.gFunPreencheZero(COALESCE(CAST(@CodPrd AS INT),0)+1,7) "
                        If vNCM <> "" Then
                            ' ClasFis is the CodClas of the class ensured above; without an NCM it
                            ' is empty.
                            vQuery &= "  select @CodFis = CodClas from SysClasFiscal WHERE CodClasExt = " & mFunPar(lPar, vNCM) & " "
                        Else
                            vQuery &= "  select @CodFis = '' "
                        End If
                        vQuery &= "  INSERT INTO StCadPro " & gFunInsertUpdate2(vSQL, 0)
                        vQuery &= "  END "
                        ' For the listed codes, an existing product whose SitTrib is blank
                        ' receives the value from this file. A non-blank value is kept.
                        If vCST = "00" Or vCST = "10" Or vCST = "20" Or vCST = "60" Or vCST = "101" Or vCST = "102" Or vCST = "201" Or vCST = "202" Or vCST = "500" Then
                            vQuery &= "IF EXISTS (SELECT * FROM StCadPro WHERE CodInt = " & mFunPar(lPar, vCodigoInterno) & " AND LTRIM(COALESCE(SitTrib,'')) = '' ) "
                            vQuery &= "   UPDATE StCadPro SET SitTrib = " & mFunPar(lPar, vOrigem & vCST) & " WHERE CodInt = " & mFunPar(lPar, vCodigoInterno) & " "
                        End If

                        ' The product insert and the optional SitTrib update run as one batch.
                        If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                            vMSGErro = "Importa XML (StCadPro) " & vMSGErro
                            vConex.Close()
                            Return False
                        End If
                        'FIM DA INCLUSÃO DE ITENS DA TABELA DE MATERIAIS

                        'Pega CFOP
                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "prod")
                        ' The CFOP from the file is then mapped by mFunProcuraCFOP to a code in
                        ' SysNatOperacao for this CST, which may create a new row. The item and
                        ' note store the mapped code.
                        vCFOP = gFunRetText(lNode, "CFOP")

                        'Grava Classificação Fiscal (CFOP)

                        vCFOP = mFunProcuraCFOP(vCFOP, vCST)

                        ' Only the first det sets the note's CfoOpr.
                        If vFlaNotaComplementar = True Then

                            ' lPar still holds the product batch values, so vCFOP becomes the next
                            ' @p number and the whole list is passed again.
                            vQuery = ""
                            vQuery &= "UPDATE "
                            vQuery &= "  StMovNotaVda "
                            vQuery &= "SET "
                            vQuery &= "   CfoOpr = " & mFunPar(lPar, vCFOP) & " "
                            vQuery &= "WHERE "
                            vQuery &= "  SeqReg = " & Trim(SeqRegMov) & " "
                            If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                                vMSGErro = "Importa XML (StMovNotaVda3) " & vMSGErro
                                vConex.Close()
                                Return False
                            End If
                        End If

                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "prod")


                        'Inclui itens do movimento 
                        '-----------------------------------
                        vSQL = ""
                        lPar.Clear()
                        ' The item key used by the IF NOT EXISTS below is TipMov 'VEND', company,
                        ' store, CodMov, @CodMat, CodVar '000', CodMovSeq 0, and the child index
                        ' in CodMatSeq and CodSeqInc.
                        vSQL &= "TipMov = 'VEND' ;" & vbNullChar
                        vSQL &= "SeqEmp = " & Str(vIDNota) & " ;" & vbNullChar
                        vSQL &= "CodLoj = " & Str(vIDLoja) & " ;" & vbNullChar
                        vSQL &= "CodMov = " & Str(CodMov) & " ;" & vbNullChar
                        vSQL &= "CodMat = @CodMat ;" & vbNullChar
                        vSQL &= "CodVar = '000' ;" & vbNullChar
                        vSQL &= "CodMovSeq = 0 ;" & vbNullChar
                        vSQL &= "CodMatSeq = " & Str(vdup) & " ;" & vbNullChar
                        vSQL &= "CodSeqInc = " & Str(vdup) & " ;" & vbNullChar
                        vSQL &= "SeqOrdDoc = " & Str(vdup) & " ;" & vbNullChar
                        vSQL &= "SeqAlt = 0 ;" & vbNullChar
                        ' Commercial quantity and unit price. The unit price is repeated in
                        ' VlrSemDesc and VlrTabela.
                        vSQL &= "Qtde = " & Str(Val(gFunRetText(lNode, "qCom"))) & " ;" & vbNullChar
                        vSQL &= "VlrUnit = " & Str(Val(gFunRetText(lNode, "vUnCom"))) & " ;" & vbNullChar
                        vSQL &= "VlrSemDesc = " & Str(Val(gFunRetText(lNode, "vUnCom"))) & " ;" & vbNullChar
                        vSQL &= "VlrTabela = " & Str(Val(gFunRetText(lNode, "vUnCom"))) & " ;" & vbNullChar
                        vSQL &= "VlrTotal = " & Str(Val(gFunRetText(lNode, "vProd"))) & " ;" & vbNullChar
                        vSQL &= "Descricao = " & mFunPar(lPar, gFunRetText(lNode, "xProd")) & " ;" & vbNullChar
                        ' @ClaFis and @CodMat are declared and filled in the item batch below.
                        vSQL &= "ClasFis = @ClaFis ;" & vbNullChar
                        vSQL &= "VlrDesconto = " & Str(Val(gFunRetText(lNode, "vDesc"))) & " ;" & vbNullChar
                        vSQL &= "VlrFrete = " & Str(Val(gFunRetText(lNode, "vFrete"))) & " ;" & vbNullChar
                        vSQL &= "VlrSeguro = " & Str(Val(gFunRetText(lNode, "vSeg"))) & " ;" & vbNullChar
                        vSQL &= "VlrOutro = " & Str(Val(gFunRetText(lNode, "vOutro"))) & " ;" & vbNullChar
                        vSQL &= "CodCfo = " & mFunPar(lPar, vCFOP) & " ;" & vbNullChar
                        ' indTot 1 gives FlaNaoTot 0, any other value present gives 1, and a
                        ' missing tag gives 0.
                        If gFunRetText(lNode, "indTot") <> "" Then
                            If Val(gFunRetText(lNode, "indTot")) = 1 Then
                                vSQL &= "FlaNaoTot = 0 ;" & vbNullChar
                            Else
                                vSQL &= "FlaNaoTot = 1 ;" & vbNullChar
                            End If
                        Else
                            vSQL &= "FlaNaoTot = 0 ;" & vbNullChar
                        End If

                        ' vTotProduto adds every item's vProd whatever its indTot.
                        vTotProduto = vTotProduto + Val(gFunRetText(lNode, "vProd"))

                        'DADOS DE IMPORTACAO
                        '----------------------------------------------------------------
                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "prod")
                        ' Only the first DI of the item is read.
                        lNode = gFunRetXML(lNode, "DI")

                        If Not lNode Is Nothing Then

                            ' Import header data is written to the note only from the first item.
                            ' Later items' DI nodes only add their adi fields to their own rows.
                            If vFlaNotaComplementar = True Then
                                vQuery = ""
                                vQuery &= "UPDATE "
                                vQuery &= "   StMovNotaVda "
                                vQuery &= "SET "
                                vQuery &= "  ImpNumDI = " & mFunPar(lPar, gFunRetText(lNode, "nDI")) & " ,"
                                vQuery &= "  ImpLocDes = " & mFunPar(lPar, gFunRetText(lNode, "xLocDesemb")) & " ,"
                                vQuery &= "  ImpUFDes = " & mFunPar(lPar, gFunRetText(lNode, "UFDesemb")) & " ,"
                                ' DI dates are added only when present, each ending with a comma,
                                ' because ImpCodExp always closes the SET list.
                                If gFunRetText(lNode, "dDI") <> "" Then
                                    vQuery &= "  ImpDtaDI = '" & Format(DateValue(gFunRetText(lNode, "dDI")), "yyyyMMdd") & "' ,"
                                End If
                                If gFunRetText(lNode, "dDesemb") <> "" Then
                                    vQuery &= "  ImpDtaDes = '" & Format(DateValue(gFunRetText(lNode, "dDesemb")), "yyyyMMdd") & "' ,"
                                End If
                                vQuery &= "  ImpCodExp = " & mFunPar(lPar, gFunRetText(lNode, "cExportador")) & " "
                                vQuery &= "WHERE "
                                vQuery &= "  SeqReg = " & Trim(SeqRegMov) & " "
                                If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                                    vMSGErro = "Importa XML (StMovNotaVda4) " & vMSGErro
                                    vConex.Close()
                                    Return False
                                End If
                            End If


                            ' Only the first adi under the DI is used.
                            lNode = gFunRetXML(lNode, "adi")
                            vSQL &= "ImpNumAdi = " & mFunPar(lPar, gFunRetText(lNode, "nAdicao")) & " ;" & vbNullChar
                            vSQL &= "ImpNumSeq = " & mFunPar(lPar, gFunRetText(lNode, "nSeqAdic")) & " ;" & vbNullChar
                            vSQL &= "ImpDesDI = " & Str(Val(gFunRetText(lNode, "vDescDI"))) & " ;" & vbNullChar
                            vSQL &= "ImpCodFab = " & mFunPar(lPar, gFunRetText(lNode, "cFabricante")) & " ;" & vbNullChar

                        End If
                        '----------------------------------------------------------------

                        lNode = lNodeInfNFe.ChildNodes(vdup)
                        lNode = gFunRetXML(lNode, "imposto")
                        lNode = gFunRetXML(lNode, "ICMS")
                        ' The same single-child ICMS group as in the product step.
                        lNode = lNode.ChildNodes(0)

                        If gFunRetText(lNode, "CST") <> "" Then
                            ' The item's SitTrib is origin plus CST or CSOSN for any code, unlike
                            ' the product step, which uses the short list.
                            vSQL &= "SitTrib = " & mFunPar(lPar, gFunRetText(lNode, "orig") & gFunRetText(lNode, "CST")) & " ;" & vbNullChar
                        ElseIf gFunRetText(lNode, "CSOSN") <> "" Then
                            vSQL &= "SitTrib = " & mFunPar(lPar, gFunRetText(lNode, "orig") & gFunRetText(lNode, "CSOSN")) & " ;" & vbNullChar
                        End If

                        ' Each ICMS value is written only when its tag exists, leaving the column
                        ' default otherwise.
                        If gFunRetText(lNode, "vBC") <> "" Then
                            vSQL &= "VlrBase = " & Str(Val(gFunRetText(lNode, "vBC"))) & " ;" & vbNullChar
                        End If
                        If gFunRetText(lNode, "pICMS") <> "" Then
                            vSQL &= "PerICMS = " & Str(Val(gFunRetText(lNode, "pICMS"))) & " ;" & vbNullChar
                        End If
                        If gFunRetText(lNode, "vICMS") <> "" Then
                            vSQL &= "VlrICMS = " & Str(Val(gFunRetText(lNode, "vICMS"))) & " ;" & vbNullChar
                        End If

                        If gFunRetText(lNode, "pMVAST") <> "" Then
                            vSQL &= "VlrMVA = " & Str(Val(gFunRetText(lNode, "pMVAST"))) & " ;" & vbNullChar
                        End If
                        If gFunRetText(lNode, "pICMSST") <> "" Then
                            vSQL &= "AliICMSST = " & Str(Val(gFunRetText(lNode, "pICMSST"))) & " ;" & vbNullChar
                        End If

                        If gFunRetText(lNode, "pMVAST") <> "" Then
                            ' A non-zero MVA enables the SysClasEst insert below.
                            vPerMVA = Val(gFunRetText(lNode, "pMVAST"))
                        End If


                        ' For CST 60 only the retained ST base and value are stored. For other
                        ' codes, the item's own ST base and value are stored, plus retained ST
                        ' when present. In both cases retained values add to the note totals.
                        If gFunRetText(lNode, "CST") = "60" Then
                            If gFunRetText(lNode, "vBCSTRet") <> "" Then
                                vSQL &= "VlrBaseSubCpa = " & Str(Val(gFunRetText(lNode, "vBCSTRet"))) & " ;" & vbNullChar
                                vBaseSubCpa += Val(gFunRetText(lNode, "vBCSTRet"))
                            End If
                            If gFunRetText(lNode, "vICMSSTRet") <> "" Then
                                vSQL &= "vlrICMSSubCpa = " & Str(Val(gFunRetText(lNode, "vICMSSTRet"))) & " ;" & vbNullChar
                                vIcmsSubCpa += Val(gFunRetText(lNode, "vICMSSTRet"))
                            End If
                        Else
                            If gFunRetText(lNode, "vBCST") <> "" Then
                                vSQL &= "VlrBaseSub = " & Str(Val(gFunRetText(lNode, "vBCST"))) & " ;" & vbNullChar
                            End If
                            If gFunRetText(lNode, "vICMSST") <> "" Then
                                vSQL &= "VlrIcmsSub = " & Str(Val(gFunRetText(lNode, "vICMSST"))) & " ;" & vbNullChar
                            End If

                            If gFunRetText(lNode, "vBCSTRet") <> "" Then
                                vSQL &= "VlrBaseSubCpa = " & Str(Val(gFunRetText(lNode, "vBCSTRet"))) & " ;" & vbNullChar
                                vBaseSubCpa += Val(gFunRetText(lNode, "vBCSTRet"))
                            End If
                            If gFunRetText(lNode, "vICMSSTRet") <> "" Then
                                vSQL &= "vlrICMSSubCpa = " & Str(Val(gFunRetText(lNode, "vICMSSTRet"))) & " ;" & vbNullChar
                                vIcmsSubCpa += Val(gFunRetText(lNode, "vICMSSTRet"))
                            End If


                        End If

                        'Totalizadores do CSOSN 101/201
                        '-----------------------------------

                        If gFunRetText(lNode, "pCredSN") <> "" Then
                            ' The Simples credit rate and value are stored on the item. The rate
                            ' also becomes the note's rate, with the last item winning, and the
                            ' value is summed.
                            vSQL &= "AliICMSCreSN = " & Str(Val(gFunRetText(lNode, "pCredSN"))) & " ;" & vbNullChar
                            vAliICMSSN = Val(gFunRetText(lNode, "pCredSN"))
                        End If
                        If gFunRetText(lNode, "vCredICMSSN") <> "" Then
                            vSQL &= "VlrIcmsCreSN = " & Str(Val(gFunRetText(lNode, "vCredICMSSN"))) & " ;" & vbNullChar
                            vICMSSN += Val(gFunRetText(lNode, "vCredICMSSN"))
                        End If

                        '-----------------------------------

                        If vPerIPI <> 0 Then
                            vSQL &= "PerIPI = " & Str(vPerIPI) & " ;" & vbNullChar
                        End If
                        vSQL &= "PerDesc = 0 ;" & vbNullChar
                        vSQL &= "PerNeg = 100 ;" & vbNullChar
                        vSQL &= "DtaAdi = GETDATE() ;" & vbNullChar
                        vSQL &= "FlaDesLiv = 0 ;" & vbNullChar
                        vSQL &= "FlaServ = 0 ;" & vbNullChar
                        vSQL &= "CodTab = 1 ;" & vbNullChar
                        vSQL &= "FatorMult = 1 ;" & vbNullChar

                        vQuery = ""
                        ' The item batch first resolves @CodMat from the product and @ClaFis from
                        ' the class. It then inserts the item only if its key is not present yet.
                        vQuery &= "DECLARE @CodMat char(10) "
                        vQuery &= "DECLARE @ClaFis char(2) "

                        ' The product was ensured by the earlier batch, which returns on failure,
                        ' so the lookup by CodInt finds it.
                        vQuery &= "SELECT @CodMat = CodPrd FROM StCadPro WHERE CodInt = " & mFunPar(lPar, vCodigoInterno)
                        If vNCM <> "" Then
                            vQuery &= "  select @ClaFis = CodClas from SysClasFiscal WHERE CodClasExt = " & mFunPar(lPar, vNCM) & " "
                        Else
                            vQuery &= "  select @ClaFis = '' "
                        End If

                        vQuery &= "IF NOT EXISTS ( "
                        vQuery &= "   SELECT * FROM StMovItemVda WHERE "
                        vQuery &= "      TipMov = 'VEND' AND "
                        vQuery &= "      SeqEmp = " & Str(vIDNota) & " AND "
                        vQuery &= "      CodLoj = " & Str(vIDLoja) & " AND "
                        vQuery &= "      CodMov = " & Str(CodMov) & " AND "
                        vQuery &= "      CodMat = @CodMat AND "
                        vQuery &= "      CodVar = '000' AND "
                        vQuery &= "      CodMovSeq = 0 AND "
                        vQuery &= "      CodMatSeq = " & Str(vdup) & " AND "
                        vQuery &= "      CodSeqInc = " & Str(vdup) & " "
                        vQuery &= "   ) "
                        vQuery &= "   INSERT INTO StMovItemVda " & gFunInsertUpdate2(vSQL, 0)

                        ' MVA per class and destination state is recorded once. It requires a
                        ' non-zero MVA, a destination state that is neither empty nor "EX", a
                        ' non-empty class code, and no existing row for that class and state.
                        If vPerMVA <> 0 And vUFDest <> "" And vUFDest <> "EX" Then
                            vQuery &= "IF NOT EXISTS (SELECT * FROM SysClasEst WHERE CodClas = @ClaFis AND UF = " & mFunPar(lPar, vUFDest) & ") AND COALESCE(@ClaFis, '') <> '' "
                            vQuery &= "   INSERT INTO SysClasEst (CodClas, UF, VlrMVA) VALUES (@ClaFis, " & mFunPar(lPar, vUFDest) & ", " & Str(vPerMVA) & " )"
                        End If

                        If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                            vMSGErro = "Importa XML (SysClasEst) " & vMSGErro
                            vConex.Close()
                            Return False
                        End If

                        ' Cleared only after the first det has finished, so later items skip the
                        ' header updates.
                        vFlaNotaComplementar = False

                        'Fim da gravação de Itens
                        '-----------------------------------

                    End If
                Next

                '*********************************************

                vQuery = ""
                vQuery &= "UPDATE "
                vQuery &= "  StMovNotaVda "
                vQuery &= "SET "
                ' The loop totals overwrite these header columns on every run: the sum of item
                ' vProd, the sums of retained ST base and value, the last Simples rate and the
                ' summed Simples credit.
                vQuery &= "   VlrProduto = " & Str(vTotProduto) & ", "
                vQuery &= "   VlrBaseSubCpa = " & Str(vBaseSubCpa) & ", "
                vQuery &= "   VlrIcmsSubCpa = " & Str(vIcmsSubCpa) & ", "
                vQuery &= "   AliICMSCreSN = " & Str(vAliICMSSN) & ", "
                vQuery &= "   VlrICMSCreSN = " & Str(vICMSSN) & " "
                vQuery &= "WHERE "
                vQuery &= "  SeqReg = " & Trim(SeqRegMov) & " "
                If Not gFunExeSQL(vConex, vQuery, True, vMSGErro) Then
                    vMSGErro = "Importa XML (StMovNotaVda5) " & vMSGErro
                    vConex.Close()
                    Return False
                End If
            End If

        End If

        lXML = Nothing
        vConex.Close()
        ' This is also reached when the header could not be read back; then only the customer and
        ' header steps have run.
        Return True

    End Function


    ''' <summary>
    ''' Records a purchase note known only from its summary XML (resNFe). It checks vCNPJ against
    ''' the registered companies, skips keys already present, and inserts a stMovNotaCpa header with
    ''' FlaTemp = 2 and no items. It returns True both after the insert and when the key already
    ''' exists, with vMSGErro explaining the latter, and False on any other failure.
    ''' mSubImportaNFeCompra later updates the FlaTemp 2 row in place, and mSubIntegraNFeCpa refuses
    ''' it.
    ''' </summary>
    Public Function mSubImportaNFeCompraResumo(ByRef vFileName As String, ByRef vCNPJ As String, ByRef vMSGErro As String)
        'Importa arquivos no layout XML da NFe de Compra do Resumo
        Dim vIDNota As Integer
        Dim vIDLoja As Integer
        ' Error text from gFunExeSQL goes here first and is copied into vMSGErro with a prefix
        ' only on failure.
        Dim vMSGErroTmp As String = ""
        Dim lXML As New Xml.XmlDocument
        Dim vQuery As String = ""
        Dim vSQLComando As String = ""
        Dim vReader As SqlClient.SqlDataReader = Nothing
        Dim lNode As Xml.XmlNode
        Dim lPar As New List(Of Object)

        'Verifica se a empresa é cadastrada por loja
        Dim vFlaTiara As String = gFunPegaParametro("gParFlaTiara", "0")

        '*********************************
        'VERIFICA CONEXAO COM SYSTEM
        '*********************************

        Dim vConex As New SqlClient.SqlConnection
        Try
            vConex = New SqlClient.SqlConnection(gConnectSys)
            vConex.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            Return False
        End Try

        'Verificar o CNPJ da Empresa
        '----------------------------------------------
        If vFlaTiara = 1 Then
            ' The company comes from the caller's vCNPJ, not from the file; in the summary, the
            ' emitter is the supplier.
            vQuery = "SELECT 1 AS SeqReg, CodLoj AS SeqCtaPri FROM SysEmpresa_loja WHERE DocCGC = '" & vCNPJ & "' "
        Else
            vQuery = "SELECT SeqReg, SeqCtaPri FROM SysEmpresa WHERE DocCGC = '" & vCNPJ & "' "
        End If
        If gSubOpenDynaset(vConex, vQuery, vReader) Then
            If vReader.Read Then
                vIDNota = gFunMostra(vReader, "SeqReg", 0)
                vIDLoja = gFunMostra(vReader, "SeqCtaPri", 0)
            Else
                vMSGErro = "CNPJ [" & vCNPJ & "] Divergente do CNPJ do Destinatário"
                vConex.Close()
                Return False
            End If
            vReader.Close()
        Else
            ' When the query cannot run, the message comes from the global gsErro.
            vMSGErro = gsErro
            vConex.Close()
            Return False
        End If

        'Lê arquivo XML do Resumo
        lXML = New Xml.XmlDocument
        ' The XML is loaded only after the company check has passed.
        lXML.Load(vFileName)

        'Buscar o CNPJ do Fornecedor
        lNode = lXML.GetElementsByTagName("resNFe").Item(0)

        Dim vResChaveNFE As String
        Dim vResCNPJEmissor As String
        Dim vResNomeEmissor As String
        Dim vResIEEmissor As String
        Dim vResDhEmi As String
        Dim vResTpNF As String
        Dim vResValorNFE As Decimal
        Dim vResNumNF As String
        Dim vResNumSerie As String
        Dim vResNumNFFiscal As String

        vResChaveNFE = gFunRetText(lNode, "chNFe")
        ' Supplier document: CNPJ and CPF concatenated, so whichever tag exists supplies it.
        vResCNPJEmissor = gFunRetText(lNode, "CNPJ") & gFunRetText(lNode, "CPF")
        vResNomeEmissor = gFunRetText(lNode, "xNome")
        vResIEEmissor = gFunRetText(lNode, "IE")
        vResDhEmi = gFunRetText(lNode, "dhEmi")
        vResTpNF = IIf(gFunRetText(lNode, "tpNF") = "0", "1", "0")
        ' Val parses the total with a dot decimal separator; a missing tag gives 0.
        vResValorNFE = Val(gFunRetText(lNode, "vNF"))

        vResNumSerie = Mid(vResChaveNFE, 21, 2)
        ' Characters 23 to 25 of the access key. These are the characters written as CodSerie
        ' below, without leading zeros, e.g. "001" becomes "1".
        vResNumNF = Mid(vResChaveNFE, 23, 3)
        ' Characters 26 to 34 of the key, through Val and Trim, give the note number without
        ' leading zeros, e.g. "000012345" becomes "12345".
        vResNumNFFiscal = Trim(Val(Mid(vResChaveNFE, 26, 9)))

        'Verifica se registro já existe na base de dados 
        vQuery = ""
        vQuery &= "SELECT "
        vQuery &= "   SeqReg, "
        vQuery &= "   FlaTemp "
        vQuery &= "FROM "
        vQuery &= "   stMovNotaCpa "
        vQuery &= "WHERE  "
        ' Any existing row with this key, whatever its FlaTemp, stops the import. The function
        ' still returns True, so the caller treats the file as handled.
        vQuery &= "   ChaveAcesso = " & mFunPar(lPar, vResChaveNFE) & " "
        If gSubOpenDynaset(vConex, vQuery, vReader, lPar) Then
            If vReader.Read Then
                vReader.Close()
                vMSGErro = "NFe de Compra já consta na Base de Dados"
                vConex.Close()
                Return True
            Else
                vReader.Close()
            End If
        End If

        vSQLComando = ""
        lPar.Clear()
        ' DtaEnt comes from dhEmi: year from characters 1 to 4, month from 6 to 7 and day from 9
        ' to 10, so a dash-separated year-month-day text is expected.
        vSQLComando &= "DtaEnt = '" & Format(DateSerial(Mid(vResDhEmi, 1, 4), Mid(vResDhEmi, 6, 2), Mid(vResDhEmi, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar
        vSQLComando &= "SeqEmp = " & Str(vIDNota) & " ;" & vbNullChar
        vSQLComando &= "CodLoj = " & Str(vIDLoja) & " ;" & vbNullChar
        vSQLComando &= "SeqLojDest = " & Str(vIDLoja) & " ;" & vbNullChar
        ' CodMov is computed on the server by dbo.gFunNotaCpaCodMov for this company and store at
        ' insert time.
        vSQLComando &= "CodMov = dbo.gFunNotaCpaCodMov ( " & Trim(vIDNota) & ", " & Trim(vIDLoja) & ")  ;" & vbNullChar & "  "
        vSQLComando &= "SeqAlt = 0 ;" & vbNullChar
        vSQLComando &= "ChaveAcesso = " & mFunPar(lPar, vResChaveNFE) & " ;" & vbNullChar
        ' CodSerie and CodNot are written without leading zeros.
        vSQLComando &= "CodSerie = '" & Trim(Val(vResNumNF)) & "' ;" & vbNullChar
        vSQLComando &= "CodNot = '" & Trim(Val(vResNumNFFiscal)) & "' ;" & vbNullChar
        vSQLComando &= "CodCgcCpf = " & mFunPar(lPar, vResCNPJEmissor) & " ;" & vbNullChar
        vSQLComando &= "CodInscEst = " & mFunPar(lPar, vResIEEmissor) & " ;" & vbNullChar
        ' NomFor and RazSoc are the emitter's name cut to 30 and 80 characters.
        vSQLComando &= "NomFor = " & mFunPar(lPar, Mid(vResNomeEmissor, 1, 30)) & " ;" & vbNullChar
        vSQLComando &= "RazSoc = " & mFunPar(lPar, Mid(vResNomeEmissor, 1, 80)) & " ;" & vbNullChar
        vSQLComando &= "VlrTotal = " & Str(vResValorNFE) & " ;" & vbNullChar
        ' The summary carries no product total, so VlrProduto repeats the note total.
        vSQLComando &= "VlrProduto = " & Str(vResValorNFE) & " ;" & vbNullChar
        vSQLComando &= "UserID = '" & gsUserId & "' ;" & vbNullChar
        vSQLComando &= "DtaEdt = GETDATE() ;" & vbNullChar
        vSQLComando &= "DtaAdi = GETDATE() ;" & vbNullChar
        vSQLComando &= "FlaExporta = 0 ;" & vbNullChar
        ' FlaTemp 2 marks a summary-only row. mSubImportaNFeCompra updates such a row in place,
        ' and mSubIntegraNFeCpa refuses it.
        vSQLComando &= "FlaTemp = 2 ;" & vbNullChar
        vQuery = "INSERT INTO stMovNotaCpa " & gFunInsertUpdate2(vSQLComando, 0) & " "
        If gFunExeSQL(vConex, vQuery, True, vMSGErroTmp, lPar) Then
            vConex.Close()
            Return True
        Else
            vMSGErro = "Erro: " & vMSGErroTmp
            vConex.Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Completes an imported purchase note identified by vSeqReg. It loads the header, finds or
    ''' creates the supplier, and links unlinked COMP items to purchase-order items through
    ''' FindItemPedCompra. It then copies staged payments into FinMovPagamento and stamps SeqFor and
    ''' FlaTemp = 0 on the note. It returns False with vMSGErro for a missing note, a summary-only
    ''' note or a failed mandatory step. The item link updates and payment copies ignore their own
    ''' errors.
    ''' </summary>
    Function mSubIntegraNFeCpa(vSeqReg As Integer, ByRef vMSGErro As String)
        'Integração das Notas de Compra
        Dim vMSGErroTmp As String
        ' Reused for the header, supplier, history and payment reads; each reader is closed before
        ' the next use on the same connection.
        Dim lReader As SqlClient.SqlDataReader = Nothing
        Dim vQuery As String
        Dim vSQL As String
        Dim vSQLComando As String
        Dim vSeqEmp As Integer
        Dim vCodLoj As Integer
        Dim vCodMov As Integer
        Dim vDtaEnt As Date

        ' Comes first from the note row. The supplier lookup below replaces it whenever a supplier
        ' with the same document exists.
        Dim vSeqFor As Integer
        Dim vCodCgcCpf As String
        Dim vNomFor As String
        Dim vRazSoc As String
        Dim vCodInscEst As String
        Dim vEndNom As String
        Dim vEndBai As String
        Dim vEndCid As String
        Dim vEndUF As String
        Dim vEndCEP As String
        Dim vNumTel As String

        ' Set to 1 when the supplier has at least one purchase order for this company and store
        ' dated within the last three months. It is passed to FindItemPedCompra as @TemPed.
        Dim vTemPed As Integer = 0
        ' Budget and history sequences for payment rows. They come from the supplier, or, when
        ' both are 0, from the SysHistorico row with CodSys 'CPACPA'.
        Dim vSeqRegBdg As Integer = 0
        Dim vSeqRegHis As Integer = 0
        ' Staged payments are copied only when the supplier has FlaIntegraNFe = 1, or in per-store
        ' mode.
        Dim vFlaIntegraNFe As Boolean = False

        Dim vListaCFOP As String = ""
        Dim lPar As New List(Of Object)

        vListaCFOP &= ".1201.1202.1203.1204.1208.1209.1410.1411.1503.1504.1505.6201"
        vListaCFOP &= ".1506.1553.1660.1661.1662.1918.1919.2201.2202.2203.2204.2208"
        vListaCFOP &= ".2209.2410.2411.2503.2504.2505.2506.2553.2660.2661.2662.2918"
        vListaCFOP &= ".2919.3201.3202.3211.3503.3553.5201.5202.5208.5209.5210.5410"
        vListaCFOP &= ".5411.5412.5413.5503.5553.5555.5556.5660.5661.5662.5918.5919.5929"
        vListaCFOP &= ".6202.6208.6209.6210.6410.6411.6412.6413.6503.6553.6555.6556"
        vListaCFOP &= ".6660.6661.6662.6918.6919.6929.7201.7202.7210.7211.7501.7553.7556"

        Dim vFlaTiara As String = gFunPegaParametro("gParFlaTiara", "0")
        ' The default CodVar is a string of zeros as long as this setting, e.g. "99" gives "00".
        Dim vVarFormat As String = gFunPegaParametro("gParCodigoSubMatFormato", "99")
        ' Product code used for items that match no order item, or whose match has an empty code.
        Dim vCodProduSemRefTmp As String = gFunPegaParametro("gParCodigoMaterialNovo", "9999")
        ' A value of 1 allows a missing supplier to be created from the note's stored data.
        Dim vFlaImportaFornecedor As Integer = gFunPegaParametro("gParNFeCpaImpForn", "0")

        '*********************************
        'VERIFICA CONEXAO COM SYSTEM
        '*********************************
        Dim vConex As New SqlClient.SqlConnection
        Try
            vConex = New SqlClient.SqlConnection(gConnectSys)
            vConex.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            Return False
        End Try

        '*********************************
        'VERIFICA SEGUNDA CONEXAO COM SYSTEM
        '*********************************
        Dim vConex2 As New SqlClient.SqlConnection
        ' Second connection: unless Multiple Active Result Sets is enabled, a SqlConnection cannot
        ' run another command while a DataReader on it is open. The item loop keeps lReaderItem
        ' open on vConex while it executes on vConex2. If this open fails, the first connection is
        ' closed before returning.
        Try
            vConex2 = New SqlClient.SqlConnection(gConnectSys)
            vConex2.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            vConex.Close()
            Return False
        End Try

        vQuery = ""
        vQuery &= "SELECT "
        vQuery &= "   A.SeqEmp, "
        vQuery &= "   A.CodLoj, "
        vQuery &= "   A.CodMov, "
        vQuery &= "   A.DtaEnt, "
        vQuery &= "   A.SeqReg, "
        vQuery &= "   A.FlaTemp, "
        vQuery &= "   A.SeqFor, "
        vQuery &= "   A.CodCgcCpf, "
        vQuery &= "   A.NomFor, "
        vQuery &= "   A.RazSoc, "
        vQuery &= "   A.CodInscEst, "
        vQuery &= "   A.EndNom, "
        vQuery &= "   A.EndBai, "
        vQuery &= "   A.EndCid, "
        vQuery &= "   A.EndUF, "
        vQuery &= "   A.EndCEP, "
        vQuery &= "   A.NumTel "
        vQuery &= "FROM "
        vQuery &= "   stMovNotaCpa A "
        vQuery &= "WHERE  "
        vQuery &= "   A.SeqReg = " & Trim(vSeqReg) & " "
        If gSubOpenDynaset(vConex, vQuery, lReader) Then
            If lReader.Read Then
                ' FlaTemp 2 is the summary-only state set by mSubImportaNFeCompraResumo; such a
                ' note is refused.
                If gFunMostra(lReader, "FlaTemp", 0) = 2 Then
                    lReader.Close()
                    vMSGErro = "NFe de Compra sem manifesto"
                    vConex.Close() : vConex2.Close()
                    Return False
                End If

                vSeqEmp = gFunMostra(lReader, "SeqEmp", 0)
                vCodLoj = gFunMostra(lReader, "CodLoj", 0)
                vCodMov = gFunMostra(lReader, "CodMov", 0)
                ' Defaults to Now when DtaEnt is null. The date bounds the order search window
                ' below.
                vDtaEnt = gFunMostra(lReader, "DtaEnt", Now)

                vSeqFor = gFunMostra(lReader, "SeqFor", 0)
                vCodCgcCpf = gFunMostra(lReader, "CodCgcCpf", "")
                vNomFor = gFunMostra(lReader, "NomFor", "")
                vRazSoc = gFunMostra(lReader, "RazSoc", "")
                vCodInscEst = gFunMostra(lReader, "CodInscEst", "")
                vEndNom = gFunMostra(lReader, "EndNom", "")
                vEndBai = gFunMostra(lReader, "EndBai", "")
                vEndCid = gFunMostra(lReader, "EndCid", "")
                vEndUF = gFunMostra(lReader, "EndUF", "")
                vEndCEP = gFunMostra(lReader, "EndCEP", "")
                vNumTel = gFunMostra(lReader, "NumTel", "")

            Else
                vMSGErro = "NFe de Compra não encontrado"
                vConex.Close() : vConex2.Close()
                Return False
            End If
            lReader.Close()
        Else
            vMSGErro = "Erro consulta stMovNotaCpa"
            vConex.Close() : vConex2.Close()
            Return False
        End If


        '------------------------------------------------------------------------------------------

        vQuery = ""
        vQuery &= "SELECT "
        vQuery &= "   A.SeqReg, "
        vQuery &= "   A.FlaIntegraNFe, "
        vQuery &= "   A.SeqBdgCpa, "
        vQuery &= "   A.SeqHisCpa, "
        vQuery &= "   (SELECT "
        vQuery &= "       COUNT(*) "
        vQuery &= "    FROM "
        vQuery &= "       StMovPedCompra Y "
        vQuery &= "    WHERE "
        vQuery &= "       Y.SeqFor = A.SeqReg AND "
        vQuery &= "       Y.SeqEmp = " & Trim(vSeqEmp) & " AND "
        vQuery &= "       Y.CodLoj = " & Trim(vCodLoj) & " AND "
        ' This three-month window counts back from the current time, while mSubImportaNFeCompra
        ' counts back from the emission date.
        vQuery &= "       Y.DtaEnt >= '" & Format(DateAdd(DateInterval.Month, -3, Now), "yyyyMMdd") & "' "
        vQuery &= "   ) AS QtdPed "
        vQuery &= "FROM "
        vQuery &= "   StFornec A "
        vQuery &= "WHERE  "
        ' The supplier is matched by the document stored on the note. With no match, the values
        ' above keep what they already held.
        vQuery &= "   A.CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & " "
        If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
            If lReader.Read Then
                vFlaIntegraNFe = IIf(gFunMostra(lReader, "FlaIntegraNFe", 0) = 1, True, False)
                vSeqFor = gFunMostra(lReader, "SeqReg", 0)
                vSeqRegBdg = gFunMostra(lReader, "SeqBdgCpa", 0)
                vSeqRegHis = gFunMostra(lReader, "SeqHisCpa", 0)
                If gFunMostra(lReader, "QtdPed", 0) > 0 Then
                    vTemPed = 1
                End If
            End If
            lReader.Close()
        End If

        'CADASTRO DE FORNECEDOR PELO XML DA NOTA FISCAL
        '*********************************************************
        If vSeqFor = 0 And vFlaImportaFornecedor = 1 Then

            ' Supplier creation runs only when no supplier was found and the setting allows it.
            ' Its data comes from the note row, with names cut to 60 and 80 characters.
            vSQL = ""
            lPar.Clear()
            vSQL &= "CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & ";" & vbNullChar
            ' Some fields are quoted inline with gFunTrataAspa and others go through mFunPar; both
            ' end up in the same statement bound by the same lPar.
            vSQL &= "NomFor    = '" & gFunTrataAspa(Mid(vNomFor, 1, 60)) & "';" & vbNullChar
            vSQL &= "RazSoc    = '" & gFunTrataAspa(Mid(vRazSoc, 1, 80)) & "';" & vbNullChar
            vSQL &= "CodInscEst = " & mFunPar(lPar, vCodInscEst) & ";" & vbNullChar
            vSQL &= "ENDNOM = '" & gFunTrataAspa(vEndNom) & "';" & vbNullChar
            vSQL &= "ENDBAI = '" & gFunTrataAspa(vEndBai) & "';" & vbNullChar
            vSQL &= "ENDCID = '" & gFunTrataAspa(vEndCid) & "';" & vbNullChar
            vSQL &= "ENDUF  = " & mFunPar(lPar, vEndUF) & ";" & vbNullChar
            vSQL &= "ENDCEP = " & mFunPar(lPar, vEndCEP) & ";" & vbNullChar
            vSQL &= "NUMTEL = '" & gFunTrataAspa(vNumTel) & "';" & vbNullChar

            ' The audit columns name this routine and the user 'sa'.
            vSQL &= "ModuloAdd = '" & gFunTrataAspa("ModImpXML.mSubIntegraNFeCpa") & "' ;" & vbNullChar
            vSQL &= "UserIDAdd = 'sa' ;" & vbNullChar
            vSQL &= "DtaAdt = GETDATE() ;" & vbNullChar

            vQuery = ""
            ' The insert is guarded by document. The supplier is then read back to get its SeqReg,
            ' whether or not this call inserted it.
            vQuery &= "IF NOT EXISTS (SELECT * FROM StFornec WHERE CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & ") "
            vQuery &= "   INSERT INTO StFornec " & gFunInsertUpdate2(vSQL, 0)
            If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp, lPar) Then
                vMSGErro = "StFornec: " & vMSGErroTmp
                vConex.Close() : vConex2.Close()
                Return False
            End If
            vQuery = ""
            vQuery &= "SELECT "
            vQuery &= "   SeqReg "
            vQuery &= "FROM "
            vQuery &= "   StFornec "
            vQuery &= "WHERE  "
            vQuery &= "   CodCgcCpf = " & mFunPar(lPar, vCodCgcCpf) & " "
            If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                If lReader.Read Then
                    vSeqFor = gFunMostra(lReader, "SeqReg", 0)
                End If
                lReader.Close()
            End If
        End If

        '**********************************
        'VINCULA ITENS AOS PEDIDOS DE COMPRA
        '**********************************

        vQuery = ""
        ' This note's items are found by TipMov 'COMP' plus company, store and CodMov, the key
        ' under which mSubImportaNFeCompra writes them.
        vQuery &= "SELECT * FROM StMovItemVda A "
        vQuery &= "WHERE A.TipMov = 'COMP' AND A.SeqEmp = " & Trim(vSeqEmp) & " AND A.CodLoj = " & Trim(vCodLoj) & " AND A.CodMov = " & Trim(vCodMov) & " "
        Dim lReaderItem As SqlClient.SqlDataReader = Nothing
        If gSubOpenDynaset(vConex, vQuery, lReaderItem) Then
            Do While lReaderItem.Read

                ' Items already linked to an order (non-zero SeqRegPedCpa) are left unchanged.
                If gFunMostra(lReaderItem, "SeqRegPedCpa", 0) = 0 Then

                    Dim vSeqReqItem As Integer
                    vSeqReqItem = gFunMostra(lReaderItem, "SeqReg", 0)

                    Dim vSeqRegPed As Integer
                    Dim vSeqRegIte As Integer
                    Dim vCodPrd As String
                    Dim vCodVar As String
                    Dim vCodInt As String

                    Dim vNumSeqPed As String = ""

                    ' An xPed shorter than 8 characters is left-padded with zeros, e.g. "123"
                    ' becomes "00000123". An xPed of 8 or more characters leaves vNumSeqPed empty.
                    If Trim(gFunMostra(lReaderItem, "xPed", "")) <> "" Then
                        If Len(Trim(gFunMostra(lReaderItem, "xPed", ""))) < 8 Then
                            vNumSeqPed = New String("0"c, 8 - Len(Trim(gFunMostra(lReaderItem, "xPed", "")))) & Trim(gFunMostra(lReaderItem, "xPed", ""))
                        End If
                    End If

                    vSQLComando = ""
                    ' FindItemPedCompra receives the item's reference, price and quantity, the
                    ' order number as @p0, and a window from three months before DtaEnt up to
                    ' DtaEnt. Its first row, if any, supplies the order and order-item keys.
                    vSQLComando &= "EXEC FindItemPedCompra "
                    vSQLComando &= "   @SeqEmp    = " & Trim(vSeqEmp) & ", "
                    vSQLComando &= "   @CodLoj    = " & Trim(vCodLoj) & ", "
                    vSQLComando &= "   @CodFor    = " & Trim(vSeqFor) & ", "
                    vSQLComando &= "   @TemPed    = " & Str(vTemPed) & " , "
                    vSQLComando &= "   @CodPed    = @p0 , "
                    vSQLComando &= "   @CodRef    = '" & gFunTrataAspa(Trim(gFunMostra(lReaderItem, "CodRef", ""))) & "', "
                    vSQLComando &= "   @VlrUnit   = " & Str(gFunMostra(lReaderItem, "VlrUnit", 0)) & ", "
                    vSQLComando &= "   @Qtde      = " & Str(gFunMostra(lReaderItem, "Qtde", 0)) & ", "
                    vSQLComando &= "   @DtaIni    = '" & Format(DateAdd("m", -3, vDtaEnt), "yyyyMMdd") & " ', "
                    vSQLComando &= "   @DtaFim    = '" & Format(vDtaEnt, "yyyyMMdd") & "' " & vbCrLf
                    ' Runs on vConex2 because lReaderItem is still open on vConex.
                    Dim vComando As New SqlClient.SqlCommand(vSQLComando, vConex2)
                    vComando.Parameters.AddWithValue("@p0", Trim(vNumSeqPed))
                    Dim vReaderTmp As SqlClient.SqlDataReader = vComando.ExecuteReader
                    If vReaderTmp.Read Then
                        vSeqRegPed = gFunMostra(vReaderTmp, "SeqRegPed", 0)
                        vSeqRegIte = gFunMostra(vReaderTmp, "SeqRegIte", 0)
                        vCodPrd = gFunMostra(vReaderTmp, "CodPrd", "")
                        vCodVar = gFunMostra(vReaderTmp, "CodVar", "")
                        vCodInt = gFunMostra(vReaderTmp, "CodInt", "")
                        ' Empty codes in the matched row fall back to the configured defaults.
                        If Trim(vCodPrd) = "" Then
                            vCodPrd = vCodProduSemRefTmp
                        End If
                        If Trim(vCodInt) = "" Then
                            vCodInt = vCodProduSemRefTmp
                        End If
                        If Trim(vCodVar) = "" Then
                            vCodVar = New String("0"c, Len(vVarFormat))
                        End If
                    Else
                        vSeqRegPed = 0
                        vSeqRegIte = 0
                        vCodInt = vCodProduSemRefTmp
                        vCodPrd = vCodProduSemRefTmp
                        vCodVar = New String("0"c, Len(vVarFormat))
                    End If
                    vReaderTmp.Close()
                    ' Only a matched order changes the item: product, variant and both order keys
                    ' are written. The UPDATE's result is ignored.
                    If vSeqRegPed <> 0 Then
                        vSQL = ""
                        vSQL &= "CodMat     = '" & vCodPrd & "' ;" & vbNullChar
                        vSQL &= "CodVar     = '" & vCodVar & "' ;" & vbNullChar
                        vSQL &= "SeqRegPedCpa  = " & Str(vSeqRegPed) & " ;" & vbNullChar
                        vSQL &= "SeqRegIteCpa  = " & Str(vSeqRegIte) & " ;" & vbNullChar
                        vQuery = ""
                        vQuery &= "   UPDATE "
                        vQuery &= "      stMovItemVda "
                        vQuery &= "   SET "
                        vQuery &= "      " & gFunInsertUpdate2(vSQL, 1) & " "
                        vQuery &= "   WHERE "
                        vQuery &= "      SeqReg = " & Trim(vSeqReqItem) & " "
                        Call gFunExeSQL(vConex2, vQuery, True, vMSGErroTmp)
                    End If
                End If
            Loop
            lReaderItem.Close()

        End If

        ' Fallback read through gDbSys, a separate global connection, rather than vConex.
        If vSeqRegHis = 0 And vSeqRegBdg = 0 Then
            vQuery = "SELECT A.SeqReg, A.SeqBudget FROM SysHistorico A WHERE A.CodSys = 'CPACPA' "
            If gSubOpenDynaset(gDbSys, vQuery, lReader) Then
                If lReader.Read Then
                    vSeqRegHis = gFunMostra(lReader, "SeqReg", 0)
                    vSeqRegBdg = gFunMostra(lReader, "SeqBudget", 0)
                End If
                lReader.Close()
            End If
        End If

        ' Staged payments are moved when the supplier integrates notes or when per-store mode is
        ' on.
        If vFlaIntegraNFe = True Or vFlaTiara <> 0 Then

            'Inclui condições de pagamento da Nota Fiscal
            '*********************************************************
            vQuery = ""
            ' Each FinMovPagamento_temp row for this note (TipMov 'NFCP', SeqDoc = the note's
            ' SeqReg) is copied column by column. SeqBudget, SeqHis and CodCtaCR are replaced by
            ' the budget, history and supplier resolved above. mSubImportaNFeCompra writes these
            ' staged rows.
            vQuery &= "SELECT * FROM FinMovPagamento_temp A "
            vQuery &= "WHERE "
            vQuery &= "   TipMov = 'NFCP' AND "
            vQuery &= "   SeqDoc = " & Str(vSeqReg) & "  "
            If gSubOpenDynaset(vConex, vQuery, lReader) Then
                Do While lReader.Read

                    vQuery = ""
                    vQuery &= "INSERT INTO FinMovpagamento ("
                    vQuery &= "   TipMov, SeqDoc, "
                    vQuery &= "   DtaVenc, DtaPrePag, "
                    vQuery &= "   CodDoc, "
                    vQuery &= "   VlrTotal, DtaEnt, "
                    vQuery &= "   NumPar, Observacao, "
                    vQuery &= "   ObsComp, FlaConciliado, "
                    vQuery &= "   FlaMultiplo, FlaSys, "
                    vQuery &= "   FlaDC, SeqEmp, TipPag, "
                    vQuery &= "   FlaPag, TipCtaDB, "
                    vQuery &= "   CodGrpCtaDB, CodCtaDB, "
                    vQuery &= "   TipCtaCR, CodGrpCtaCR, "
                    vQuery &= "   SeqBudget, SeqHis, CodCtaCR) "
                    vQuery &= "VALUES "
                    vQuery &= "   ("
                    vQuery &= "   '" & Trim(gFunMostra(lReader, "TipMov", "")) & "', " & Trim(gFunMostra(lReader, "SeqDoc", 0)) & ", "
                    vQuery &= "   '" & Format(gFunMostra(lReader, "DtaVenc", Now), "yyyyMMdd") & "', '" & Format(gFunMostra(lReader, "DtaPrePag", Now), "yyyyMMdd") & "', "
                    vQuery &= "   '" & gFunTrataAspa(gFunMostra(lReader, "CodDoc", "")) & "', "
                    vQuery &= "   " & Str(gFunMostra(lReader, "VlrTotal", 0)) & ", '" & Format(gFunMostra(lReader, "DtaEnt", 0), "yyyyMMdd") & "', "
                    vQuery &= "   " & Trim(gFunMostra(lReader, "NumPar", 0)) & ", '" & gFunTrataAspa(gFunMostra(lReader, "Observacao", "")) & "', "
                    vQuery &= "   '" & gFunTrataAspa(gFunMostra(lReader, "ObsComp", "")) & "', " & Trim(gFunMostra(lReader, "FlaConciliado", 0)) & ", "
                    vQuery &= "   " & Trim(gFunMostra(lReader, "FlaMultiplo", 0)) & ", " & Trim(gFunMostra(lReader, "FlaSys", 0)) & ", "
                    vQuery &= "   '" & Trim(gFunMostra(lReader, "FlaDC", "")) & "', " & Trim(gFunMostra(lReader, "SeqEmp", 0)) & ", " & Trim(gFunMostra(lReader, "TipPag", 0)) & ", "
                    vQuery &= "   " & Trim(gFunMostra(lReader, "FlaPag", 0)) & ", '" & Trim(gFunMostra(lReader, "TipCtaDB", "")) & "', "
                    vQuery &= "   '" & Trim(gFunMostra(lReader, "CodGrpCtaDB", "")) & "', " & Trim(gFunMostra(lReader, "CodCtaDB", 0)) & ",  "
                    vQuery &= "   '" & Trim(gFunMostra(lReader, "TipCtaCR", "")) & "', '" & Trim(gFunMostra(lReader, "CodGrpCtaCR", "")) & "', "
                    vQuery &= "   " & Trim(vSeqRegBdg) & ", " & Trim(vSeqRegHis) & ", " & Trim(vSeqFor) & " "
                    vQuery &= "   )"
                    vQuery &= "   "
                    ' Outside per-store mode, each copied parcel is followed in the same batch by
                    ' EXEC ProcRateiaPedCpa for that parcel number.
                    If vFlaTiara = 0 Then
                        vQuery &= "EXEC ProcRateiaPedCpa  @TipMov = 'NFCP', @SeqDoc = " & Str(vSeqReg) & ",@NumPar  = " & Trim(gFunMostra(lReader, "NumPar", 0)) & " "
                    End If
                    vMSGErroTmp = ""
                    ' Runs on vConex2 because lReader is open on vConex. A failure is left in
                    ' vMSGErroTmp and the loop continues.
                    Call gFunExeSQL(vConex2, vQuery, True, vMSGErroTmp)

                Loop
                lReader.Close()
            End If

        End If

        ' In per-store mode, unpaid ENTR payments of every purchase order linked to this note's
        ' items are deleted. The cursor walks each linked SeqRegPedCpa; unlinked items yield NULL,
        ' which matches no row.
        If vFlaTiara <> 0 Then
            'Remove os pagamentos pendentes dos pedidos de compra vinculados
            '*********************************************************
            vQuery = ""
            vQuery &= "DECLARE "
            vQuery &= "   @SeqRegPedCpa INTEGER "
            vQuery &= "DECLARE Cur_AcePagtoPedCpa CURSOR FOR "
            vQuery &= "   SELECT B.SeqRegPedCpa "
            vQuery &= "   FROM StMovNotaCpa A "
            vQuery &= "        left join StMovItemVda B on B.TipMov = 'COMP' and B.SeqEmp = A.SeqEmp and B.CodLoj = A.CodLoj and B.CodMov = A.CodMov  "
            vQuery &= "        left join StMovPedCompra C on C.SeqReg = B.SeqRegPedCpa  "
            vQuery &= "   WHERE  "
            vQuery &= "        A.SeqReg = " & Str(vSeqReg) & " "
            vQuery &= "OPEN Cur_AcePagtoPedCpa "
            vQuery &= "FETCH NEXT FROM Cur_AcePagtoPedCpa INTO @SeqRegPedCpa "
            vQuery &= "WHILE (@@FETCH_STATUS <> -1) "
            vQuery &= "   BEGIN "
            ' coalesce(FlaPag,0) = 0 keeps payments already marked paid.
            vQuery &= "   DELETE FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 0 "
            vQuery &= "   FETCH NEXT FROM Cur_AcePagtoPedCpa INTO @SeqRegPedCpa "
            vQuery &= "   END "
            vQuery &= "DEALLOCATE Cur_AcePagtoPedCpa"
            If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp) Then
                vMSGErro = "AcertaPagtoPedCpa: " & vMSGErroTmp
                vConex.Close() : vConex2.Close()
                Return False
            End If
        End If

        vQuery = ""
        vQuery &= "UPDATE "
        vQuery &= "   stMovNotaCpa "
        vQuery &= "SET "
        ' Final step: the note gets the resolved supplier and FlaTemp 0, which marks it as
        ' integrated.
        vQuery &= "   SeqFor = " & Trim(vSeqFor) & ", FlaTemp = 0 "
        vQuery &= "WHERE  "
        vQuery &= "   SeqReg = " & Trim(vSeqReg) & " "
        If gFunExeSQL(vConex, vQuery, True, vMSGErroTmp) Then
            vConex.Close() : vConex2.Close()
            Return True
        Else
            vMSGErro = "Erro:" & vMSGErroTmp
            vConex.Close() : vConex2.Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Imports a full purchase NFe. It resolves the recipient company and stops on a key already
    ''' imported, except that a FlaTemp 2 summary row is updated in place. It finds or creates the
    ''' supplier, then builds one SQL batch that writes the header and every item, runs
    ''' GravaControle and reads the note's SeqReg back from SysControle. Payment parcels go to
    ''' FinMovPagamento, or to FinMovPagamento_temp for mSubIntegraNFeCpa to copy later, and FlaTemp
    ''' ends as 0 or 1. It returns True on success or for an already imported note.
    ''' </summary>
    Public Function mSubImportaNFeCompra(ByRef vFileName As String, ByRef vMSGErro As String)
        'Importa arquivos no layout XML da NFe de Compra
        Dim vSeqReg As Integer
        ' Number of the fat node in cobr. Parcels read after it prefix their CodDoc with it.
        Dim vCodFat As String

        Dim vListaCFOP As String = ""

        ' CFOPs listed here never turn vFlaComboPed on; the test below searches this dotted text
        ' with InStr.
        vListaCFOP &= ".1201.1202.1203.1204.1208.1209.1410.1411.1503.1504.1505.6201"
        vListaCFOP &= ".1506.1553.1660.1661.1662.1918.1919.2201.2202.2203.2204.2208"
        vListaCFOP &= ".2209.2410.2411.2503.2504.2505.2506.2553.2660.2661.2662.2918"
        vListaCFOP &= ".2919.3201.3202.3211.3503.3553.5201.5202.5208.5209.5210.5410"
        vListaCFOP &= ".5411.5412.5413.5503.5553.5555.5556.5660.5661.5662.5918.5919.5929"
        vListaCFOP &= ".6202.6208.6209.6210.6410.6411.6412.6413.6503.6553.6555.6556"
        vListaCFOP &= ".6660.6661.6662.6918.6919.6929.7201.7202.7210.7211.7501.7553.7556"

        Dim vMSGErroTmp As String = ""
        Dim lXML As New Xml.XmlDocument
        Dim vQuery As String = ""
        Dim vSQL As String = ""
        Dim lReader As SqlClient.SqlDataReader = Nothing
        Dim vVersaoXML As String
        Dim vChaveAcesso As String = ""
        ' Becomes True at the first item whose CFOP passes the test below, and is never reset
        ' within the note. It governs order matching for that item and every later one, and the
        ' payment target afterwards.
        Dim vFlaComboPed As Boolean = False
        Dim lPar As New List(Of Object)

        'Verifica se a empresa é cadastrada por loja
        Dim vFlaTiara As String = gFunPegaParametro("gParFlaTiara", "0")

        Dim vVarFormat As String = gFunPegaParametro("gParCodigoSubMatFormato", "99")
        Dim vCodProduSemRef As String = gFunPegaParametro("gParCodigoMaterialNovo", "9999")
        Dim vFlaImportaFornecedor As Integer = gFunPegaParametro("gParNFeCpaImpForn", "0")

        '*********************************
        'VERIFICA CONEXAO COM SYSTEM
        '*********************************

        Dim vConex As New SqlClient.SqlConnection
        Try
            vConex = New SqlClient.SqlConnection(gConnectSys)
            vConex.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            Return False
        End Try


        lXML = New Xml.XmlDocument
        lXML.Load(vFileName)

        Dim vSeqRegHis As Integer = 0
        Dim vSeqRegBdg As Integer = 0
        Dim vFlaIntegraNFe As Boolean = False
        Dim vSeqEmp As Integer
        Dim vCodLoj As Integer
        ' SeqReg of the first purchase order matched by any item. A non-zero value triggers the
        ' order payment adjustment at the end.
        Dim vNumSeqPed As Integer = 0
        Dim vComboPedido As Boolean = False

        Dim vNodeinfNFe As Xml.XmlNode
        Dim vNodeide As Xml.XmlNode
        Dim vNodeemit As Xml.XmlNode
        Dim vNodedest As Xml.XmlNode
        Dim vNodeTotal As Xml.XmlNode
        Dim vNodeICMSTot As Xml.XmlNode
        Dim vNodeenderDest As Xml.XmlNode
        Dim vNodeenderEmit As Xml.XmlNode
        Dim vNodeprotNFe As Xml.XmlNode
        Dim vNodeinfAdic As Xml.XmlNode

        vNodeinfNFe = lXML.GetElementsByTagName("infNFe").Item(0)
        vNodeide = gFunRetXML(vNodeinfNFe, "ide")
        vNodeemit = gFunRetXML(vNodeinfNFe, "emit")
        vNodedest = gFunRetXML(vNodeinfNFe, "dest")
        vNodeTotal = gFunRetXML(vNodeinfNFe, "total")

        vNodeICMSTot = gFunRetXML(vNodeTotal, "ICMSTot")

        vNodeenderDest = gFunRetXML(vNodedest, "enderDest")

        vNodeenderEmit = gFunRetXML(vNodeemit, "enderEmit")

        'Protocolo de autorização
        vNodeprotNFe = lXML.GetElementsByTagName("protNFe").Item(0)

        'Informações adicionais
        vNodeinfAdic = lXML.GetElementsByTagName("infAdic").Item(0)

        vVersaoXML = mFunRetAtribute(vNodeinfNFe, "versao")

        Dim vDtaEmissao As String
        ' Only exactly "3.10" or "4.00" read dhEmi; any other version reads dEmi.
        If vVersaoXML = "3.10" Or vVersaoXML = "4.00" Then
            vDtaEmissao = gFunRetText(vNodeide, "dhEmi")
        Else
            vDtaEmissao = gFunRetText(vNodeide, "dEmi")
        End If

        ' Built from characters 1 to 4, 6 to 7 and 9 to 10 of the emission text. It bounds the
        ' order and entry-request windows.
        Dim vDtaEmis As Date = DateSerial(Mid(vDtaEmissao, 1, 4), Mid(vDtaEmissao, 6, 2), Mid(vDtaEmissao, 9, 2))

        Dim vCodFornec As Integer = 0

        Dim vRecCNPJ As String
        Dim vEmiCNPJ As String
        Dim vEmiFantasia As String
        Dim vEmiNome As String
        Dim vEmiEnd As String
        Dim vEndTmp As String
        Dim vEmiBairr As String
        Dim vEmiMunic As String
        Dim vEmiUF As String
        Dim vEmiCEP As String
        Dim vEmiFone As String
        Dim vEmiIE As String
        Dim vEmiPais As String
        Dim vEmiCodPais As String

        ' The recipient's CNPJ identifies the company, and the emitter's CNPJ plus CPF identifies
        ' the supplier.
        vRecCNPJ = gFunRetText(vNodedest, "CNPJ")
        vEmiCNPJ = gFunRetText(vNodeemit, "CNPJ") & gFunRetText(vNodeemit, "CPF")
        vEmiFantasia = gFunRetText(vNodeemit, "xFant")
        vEmiNome = gFunRetText(vNodeemit, "xNome")
        vEmiEnd = gFunRetText(vNodeenderEmit, "xLgr")
        vEmiEnd = vEmiEnd & " " & gFunRetText(vNodeenderEmit, "nro")
        ' Street, number and complement are joined with spaces, e.g. xLgr "X", nro "10" and an
        ' empty xCpl give "X 10 " with a trailing space.
        vEmiEnd = Trim(vEmiEnd) & " " & gFunRetText(vNodeenderEmit, "xCpl")
        ' Feeds StFornec cut to 60 characters and the note cut to 40.
        vEndTmp = vEmiEnd
        vEmiBairr = gFunRetText(vNodeenderEmit, "xBairro")
        vEmiMunic = gFunRetText(vNodeenderEmit, "xMun")
        vEmiUF = gFunRetText(vNodeenderEmit, "UF")
        vEmiCEP = gFunRetText(vNodeenderEmit, "CEP")
        vEmiFone = gFunRetText(vNodeenderEmit, "fone")
        vEmiIE = gFunRetText(vNodeemit, "IE")
        vEmiPais = gFunRetText(vNodeenderEmit, "xPais")
        vEmiCodPais = gFunRetText(vNodeenderEmit, "cPais")

        Dim vTemPed As Integer = 0
        Dim vTemMateriais As Integer = 0
        ' Becomes True when an entry request for this supplier and note number is found, which
        ' happens only in per-store mode. It sends parcels straight to FinMovPagamento and leads
        ' to FlaTemp 0.
        Dim vBaixaNF As Boolean = False
        Dim vSeqRegSol As Integer = 0

        If vFlaTiara = 1 Then
            vQuery = "SELECT 1 AS SeqReg, CodLoj AS SeqCtaPri FROM SysEmpresa_loja WHERE DocCGC = " & mFunPar(lPar, vRecCNPJ) & " "
        Else
            vQuery = "SELECT SeqReg, SeqCtaPri FROM SysEmpresa WHERE DocCGC = " & mFunPar(lPar, vRecCNPJ) & " "
        End If
        If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
            If lReader.Read Then
                vSeqEmp = gFunMostra(lReader, "SeqReg", 0)
                vCodLoj = gFunMostra(lReader, "SeqCtaPri", 0)
            Else
                ' No company has the recipient's CNPJ, so the file is rejected before anything is
                ' written.
                vMSGErro = "CNPJ [" & vRecCNPJ & "] Divergente do CNPJ do Destinatário"
                vConex.Close()
                Return False
            End If
            lReader.Close()
        Else
            vMSGErro = gsErro
            vConex.Close()
            Return False
        End If

        '***************************************
        'verificar se a nota já consta na base
        '***************************************
        vChaveAcesso = mFunRetAtribute(vNodeinfNFe, "Id")
        vChaveAcesso = Mid(vChaveAcesso, 4)

        'Verifica se registro já existe na base de dados 
        vQuery = ""
        vQuery &= "SELECT "
        vQuery &= "   SeqReg, "
        vQuery &= "   FlaTemp "
        vQuery &= "FROM "
        vQuery &= "   stMovNotaCpa "
        vQuery &= "WHERE  "
        vQuery &= "   ChaveAcesso = " & mFunPar(lPar, vChaveAcesso) & " "
        If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
            If lReader.Read Then
                ' FlaTemp 0 or 1 means the note was already imported, and True is returned with a
                ' message. A FlaTemp 2 summary row is reused instead: its SeqReg turns the header
                ' step into an UPDATE.
                If gFunMostra(lReader, "FlaTemp", 0) < 2 Then
                    lReader.Close()
                    vMSGErro = "NFe de Compra já consta na Base de Dados"
                    vConex.Close()
                    Return True
                End If
                vSeqReg = gFunMostra(lReader, "SeqReg", 0)
            End If
            lReader.Close()
        Else
            ' If the lookup cannot run, the header is inserted as new.
            vSeqReg = 0
        End If


        vQuery = ""
        vQuery &= "SELECT "
        vQuery &= "   A.SeqReg, "
        vQuery &= "   A.FlaIntegraNFe, "
        vQuery &= "   A.SeqBdgCpa, "
        vQuery &= "   A.SeqHisCpa, "
        vQuery &= "   (SELECT "
        vQuery &= "       COUNT(*) "
        vQuery &= "    FROM "
        vQuery &= "       StMovPedCompra Y "
        vQuery &= "    WHERE "
        vQuery &= "       Y.SeqFor = A.SeqReg AND "
        vQuery &= "       Y.SeqEmp = " & Trim(vSeqEmp) & " AND "
        vQuery &= "       Y.CodLoj = " & Trim(vCodLoj) & " AND "
        ' QtdPed counts the supplier's orders for this company and store within three months
        ' before emission; QtdMat counts products linked to the supplier.
        vQuery &= "       Y.DtaEnt >= '" & Format(DateAdd(DateInterval.Month, -3, vDtaEmis), "yyyyMMdd") & "' "
        vQuery &= "   ) AS QtdPed, "
        vQuery &= "   (SELECT "
        vQuery &= "       COUNT(*) "
        vQuery &= "    FROM "
        vQuery &= "       StCadPro Y "
        vQuery &= "    WHERE "
        vQuery &= "       Y.SeqFor = A.SeqReg "
        vQuery &= "   ) AS QtdMat "
        vQuery &= "FROM "
        vQuery &= "   StFornec A "
        vQuery &= "WHERE  "
        vQuery &= "   A.CodCgcCpf = " & mFunPar(lPar, vEmiCNPJ) & " "

        If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
            If lReader.Read Then
                vFlaIntegraNFe = IIf(gFunMostra(lReader, "FlaIntegraNFe", 0) = 1, True, False)
                vCodFornec = gFunMostra(lReader, "SeqReg", 0)
                vSeqRegBdg = gFunMostra(lReader, "SeqBdgCpa", 0)
                vSeqRegHis = gFunMostra(lReader, "SeqHisCpa", 0)
                If gFunMostra(lReader, "QtdPed", 0) > 0 Then
                    vTemPed = 1
                End If
                If gFunMostra(lReader, "QtdMat", 0) > 0 Then
                    vTemMateriais = 1
                End If
            Else
                vTemPed = 0
            End If
            lReader.Close()
        End If

        'CADASTRO DE FORNECEDOR
        '***************************************************
        If vCodFornec = 0 And vFlaImportaFornecedor = 1 Then

            ' Supplier creation runs only when none was found and the setting allows it. Names are
            ' cut to 60 and 80 characters and the address to 60.
            vSQL = ""
            lPar.Clear()
            vSQL &= "CodCgcCpf = " & mFunPar(lPar, vEmiCNPJ) & ";" & vbNullChar
            vSQL &= "NomFor    = '" & gFunTrataAspa(Mid(vEmiFantasia, 1, 60)) & "';" & vbNullChar
            vSQL &= "RazSoc    = '" & gFunTrataAspa(Mid(vEmiNome, 1, 80)) & "';" & vbNullChar
            vSQL &= "CodInscEst = " & mFunPar(lPar, vEmiIE) & ";" & vbNullChar
            vSQL &= "ENDNOM = '" & gFunTrataAspa(Mid(vEndTmp, 1, 60)) & "';" & vbNullChar
            vSQL &= "ENDBAI = '" & gFunTrataAspa(vEmiBairr) & "';" & vbNullChar
            vSQL &= "ENDCID = '" & gFunTrataAspa(vEmiMunic) & "';" & vbNullChar
            vSQL &= "ENDUF  = " & mFunPar(lPar, vEmiUF) & ";" & vbNullChar
            vSQL &= "ENDCEP = " & mFunPar(lPar, vEmiCEP) & ";" & vbNullChar
            If gFunRetText(vNodeenderDest, "cPais") <> "1058" Then
                vSQL &= "EndPai = '" & gFunTrataAspa(vEmiPais) & "';" & vbNullChar
                vSQL &= "CodPais = '" & gFunTrataAspa(vEmiCodPais) & "';" & vbNullChar
            End If
            vSQL &= "NUMTEL = '" & gFunTrataAspa(vEmiFone) & "';" & vbNullChar

            vSQL &= "ModuloAdd = '" & gFunTrataAspa("ModImpXML.mSubImportaNFeCompra") & "' ;" & vbNullChar
            vSQL &= "UserIDAdd = 'sa' ;" & vbNullChar
            vSQL &= "DtaAdt = GETDATE() ;" & vbNullChar

            vQuery = ""
            vQuery &= "IF NOT EXISTS (SELECT * FROM StFornec WHERE CodCgcCpf = " & mFunPar(lPar, vEmiCNPJ) & ") "
            vQuery &= "   INSERT INTO StFornec " & gFunInsertUpdate2(vSQL, 0)
            If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp, lPar) Then
                vMSGErro = "StFornec: " & vMSGErroTmp
                vConex.Close()
                Return False
            End If
            vQuery = ""
            vQuery &= "SELECT "
            vQuery &= "   SeqReg "
            vQuery &= "FROM "
            vQuery &= "   StFornec "
            vQuery &= "WHERE  "
            vQuery &= "   CodCgcCpf = " & mFunPar(lPar, vEmiCNPJ) & " "
            If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                If lReader.Read Then
                    vCodFornec = gFunMostra(lReader, "SeqReg", 0)
                End If
                lReader.Close()
            End If

        End If

        If Not vNodeinfNFe Is Nothing Then

            'Grava dados da Nota
            '-------------------------------------------------------------
            Dim vCodPedSol As String = ""
            ' When there is no departure tag, the emission text is used as the departure date.
            Dim vDtaSaida As String = gFunRetText(vNodeide, "dhSaiEnt")
            Dim vCodigoNF As String = gFunRetText(vNodeide, "nNF")
            Dim vCodSerieNF As String = gFunRetText(vNodeide, "serie")

            Dim vNatOpe As String = gFunRetText(vNodeide, "natOp")
            Dim vObs As String = ""
            If Not vNodeinfAdic Is Nothing Then
                vObs = gFunRetText(vNodeinfAdic, "infCpl")
            End If

            ' Note totals are parsed with Val into Decimal; missing tags give 0.
            Dim vVlrBaseICM As Decimal = Val(gFunRetText(vNodeICMSTot, "vBC"))
            Dim vVlrICM As Decimal = Val(gFunRetText(vNodeICMSTot, "vICMS"))
            Dim vVlrBaseICMSST As Decimal = Val(gFunRetText(vNodeICMSTot, "vBCST"))
            Dim vVlrICMSST As Decimal = Val(gFunRetText(vNodeICMSTot, "vST"))
            Dim vVlrTotalProd As Decimal = Val(gFunRetText(vNodeICMSTot, "vProd"))
            Dim vVlrFrete As Decimal = Val(gFunRetText(vNodeICMSTot, "vFrete"))
            Dim vVlrSeguro As Decimal = Val(gFunRetText(vNodeICMSTot, "vSeg"))
            Dim vVlrOutros As Decimal = Val(gFunRetText(vNodeICMSTot, "vOutro"))
            Dim vVlrDesconto As Decimal = Val(gFunRetText(vNodeICMSTot, "vDesc"))
            Dim vVlrIPI As Decimal = Val(gFunRetText(vNodeICMSTot, "vIPI"))
            Dim vVlrTotal As Decimal = Val(gFunRetText(vNodeICMSTot, "vNF"))

            If vDtaSaida = "" Then
                vDtaSaida = vDtaEmissao
            End If

            Dim vItePro As Integer
            ' Holds one entry per item already handled (product, variant, CodMatSeq), used to
            ' number repeated products.
            Dim vMatItemVda() As tyMatItemVda
            Dim vQuerySol As String

            'Localiza a solicitação de entrada vinculada à nota
            If vFlaTiara = 1 Then
                vQuerySol = ""
                vQuerySol &= "SELECT "
                vQuerySol &= "   A.SeqReg, "
                vQuerySol &= "   B.CodDoc "
                vQuerySol &= "FROM "
                ' Searches StMovSaida rows of type 'E' for this company and store whose linked
                ' order belongs to this supplier. The entry must be dated from three months before
                ' to two months after emission, and its CodNotStr passed through dbo.gFunTiraZero
                ' must equal the note number without leading zeros, e.g. nNF "000123" compares as
                ' "123".
                vQuerySol &= "   StMovSaida A LEFT JOIN StMovpedCompra B ON B.SeqEmp = A.SeqEmp AND B.CodLoj = A.CodLoj AND B.CodMov = A.CodMovPedCpa  "
                vQuerySol &= "WHERE "
                vQuerySol &= "   A.TipMov = 'E' AND "
                vQuerySol &= "   A.SeqEmp = " & Trim(vSeqEmp) & " AND "
                vQuerySol &= "   A.CodLoj = " & Trim(vCodLoj) & " AND "
                vQuerySol &= "   B.SeqFor = " & Trim(vCodFornec) & " AND "
                vQuerySol &= "   A.DtaEnt >= '" & Format(DateAdd("m", -3, vDtaEmis), "yyyyMMdd") & "' AND "
                vQuerySol &= "   A.DtaEnt <= '" & Format(DateAdd("m", 2, vDtaEmis), "yyyyMMdd") & "' AND "
                vQuerySol &= "   [dbo].[gFunTiraZero](A.CodNotStr) = '" & Trim(Val(vCodigoNF)) & "'"
                If gSubOpenDynaset(vConex, vQuerySol, lReader) Then
                    If lReader.Read Then
                        vBaixaNF = True
                        vSeqRegSol = gFunMostra(lReader, "SeqReg", 0)
                        vTemPed = 1
                        vCodPedSol = gFunMostra(lReader, "CodDoc", "")
                    End If
                    lReader.Close()
                End If
            End If

            vSQL = ""
            lPar.Clear()
            ' FlaTemp starts at 1 and is settled after the parcels are written.
            vSQL &= "DtaEdt      = getdate() ;" & vbNullChar
            vSQL &= "UserID      = '" & gsUserId & "' ;" & vbNullChar
            vSQL &= "FlaExporta  = 0 ;" & vbNullChar
            vSQL &= "FlaImpXML   = 1 ;" & vbNullChar
            vSQL &= "FlaTemp = 1 ;" & vbNullChar
            ' SeqRegSol is written only in per-store mode with a matched request.
            If vFlaTiara = 1 And vBaixaNF Then
                vSQL &= "SeqRegSol = " & Trim(vSeqRegSol) & " ;" & vbNullChar
            End If
            vSQL &= "DtaEnt      = '" & Format(DateSerial(Mid(vDtaEmissao, 1, 4), Mid(vDtaEmissao, 6, 2), Mid(vDtaEmissao, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar
            vSQL &= "DtaSai      = '" & Format(DateSerial(Mid(vDtaSaida, 1, 4), Mid(vDtaSaida, 6, 2), Mid(vDtaSaida, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar
            vSQL &= "CodNot      = '" & gFunRetornaNumero(vCodigoNF) & "' ;" & vbNullChar
            vSQL &= "CodSerie    = " & mFunPar(lPar, vCodSerieNF) & " ;" & vbNullChar
            vSQL &= "NatOperacao = '" & gFunTrataAspa(Mid(vNatOpe, 1, 256)) & "' ;" & vbNullChar
            vSQL &= "SeqFor     = " & Str(vCodFornec) & " ;" & vbNullChar
            vSQL &= "CodCgcCpf  = " & mFunPar(lPar, vEmiCNPJ) & " ;" & vbNullChar
            ' NomFor uses the trade name when present and the legal name otherwise, cut to 30
            ' characters.
            If Trim(vEmiFantasia) = "" Then
                vSQL &= "NomFor     = '" & gFunTrataAspa(Mid(vEmiNome, 1, 30)) & "' ;" & vbNullChar
            Else
                vSQL &= "NomFor     = '" & gFunTrataAspa(Mid(vEmiFantasia, 1, 30)) & "' ;" & vbNullChar
            End If
            vSQL &= "EndNom     = '" & gFunTrataAspa(Mid(vEndTmp, 1, 40)) & "' ;" & vbNullChar
            vSQL &= "RazSoc     = '" & gFunTrataAspa(Mid(vEmiNome, 1, 80)) & "' ;" & vbNullChar
            vSQL &= "EndBai     = '" & gFunTrataAspa(Mid(vEmiBairr, 1, 30)) & "' ;" & vbNullChar
            vSQL &= "EndCid     = '" & gFunTrataAspa(Mid(vEmiMunic, 1, 30)) & "' ;" & vbNullChar
            vSQL &= "EndUF      = '" & gFunTrataAspa(Mid(vEmiUF, 1, 2)) & "' ;" & vbNullChar
            vSQL &= "EndCEP     = '" & gFunTrataAspa(Mid(vEmiCEP, 1, 8)) & "' ;" & vbNullChar
            vSQL &= "NumTel     = '" & gFunTrataAspa(Mid(vEmiFone, 1, 50)) & "' ;" & vbNullChar
            vSQL &= "CodInscEst = '" & gFunTrataAspa(Mid(vEmiIE, 1, 20)) & "' ;" & vbNullChar
            vSQL &= "ObsNota    = '" & gFunTrataAspa(Mid(vObs, 1, 255)) & "' ;" & vbNullChar
            vSQL &= "VlrProduto = " & Str(vVlrTotalProd) & " ;" & vbNullChar
            vSQL &= "VlrDesc    = " & Str(vVlrDesconto) & " ;" & vbNullChar
            vSQL &= "VlrSeguro  = " & Str(vVlrSeguro) & " ;" & vbNullChar
            vSQL &= "VlrFrete   = " & Str(vVlrFrete) & " ;" & vbNullChar
            vSQL &= "VlrOutros  = " & Str(vVlrOutros) & " ;" & vbNullChar
            vSQL &= "VlrBaseICMS     = " & Str(vVlrBaseICM) & " ;" & vbNullChar
            vSQL &= "VlrICMS         = " & Str(vVlrICM) & " ;" & vbNullChar
            vSQL &= "VlrBaseICMSSub  = " & Str(vVlrBaseICMSST) & " ;" & vbNullChar
            vSQL &= "VlrICMSSub      = " & Str(vVlrICMSST) & " ;" & vbNullChar
            vSQL &= "VlrIPI          = " & Str(vVlrIPI) & " ;" & vbNullChar
            vSQL &= "VlrTotal        = " & Str(vVlrTotal) & " ;" & vbNullChar

            vSQL &= "SeqEmp     = " & Trim(vSeqEmp) & " ;" & vbNullChar
            vSQL &= "CodLoj     = " & Trim(vCodLoj) & " ;" & vbNullChar
            vSQL &= "SeqLojDest = " & Trim(vCodLoj) & " ;" & vbNullChar
            ' CodMov is computed on the server. On the update path this also assigns a freshly
            ' computed CodMov to the reused summary row.
            vSQL &= "CodMov     = dbo.gFunNotaCpaCodMov ( " & Trim(vSeqEmp) & ", " & Trim(vCodLoj) & ")  ;" & vbNullChar & "  "
            vSQL &= "SeqAlt     = 0 ;" & vbNullChar
            vSQL &= "DtaAdi     = getdate() ;" & vbNullChar
            vSQL &= "ChaveAcesso = " & mFunPar(lPar, vChaveAcesso) & " ;" & vbNullChar
            vSQL &= "vnProt     = " & mFunPar(lPar, gFunRetText(vNodeprotNFe, "nProt")) & " ;" & vbNullChar
            vQuery = ""
            ' Start of a single batch: the header write, every item write and GravaControle are
            ' appended to vQuery and run together once after the loop.
            vQuery = vQuery & "Declare " & vbCrLf
            vQuery = vQuery & "    @CodDoc         Integer, " & vbCrLf
            vQuery = vQuery & "    @SeqAlt         Integer, " & vbCrLf
            vQuery = vQuery & "    @SeqReg         Integer, " & vbCrLf
            vQuery = vQuery & "    @CustoMedio     money, " & vbCrLf
            vQuery = vQuery & "    @CustoMedioOld  money " & vbCrLf

            ' @SeqAlt is 0 and becomes the SeqAlt of every item that matched a product code other
            ' than the default.
            vQuery = vQuery & "SELECT @SeqAlt = 0 " & vbCrLf

            If vSeqReg = 0 Then
                vQuery = vQuery & "INSERT INTO stMovNotaCpa " & gFunInsertUpdate2(vSQL, 0) & " " & vbCrLf
                ' On insert, @SeqReg is IDENT_CURRENT, the last identity value generated for
                ' stMovNotaCpa. On update it is the SeqReg already known.
                vQuery = vQuery & "SELECT @SeqReg = IDENT_CURRENT('stMovNotaCpa') " & vbCrLf
            Else
                vQuery = vQuery & "UPDATE stMovNotaCpa SET " & gFunInsertUpdate2(vSQL, 1) & " WHERE SeqReg = " & Trim(vSeqReg) & " " & vbCrLf
                vQuery = vQuery & "SELECT @SeqReg = " & Trim(vSeqReg) & " " & vbCrLf
            End If
            ' @CodDoc is the header's CodMov and is used as CodMov in every item statement below.
            vQuery = vQuery & "SELECT @CodDoc = CodMov FROM stMovNotaCpa WHERE SeqReg = @SeqReg " & vbCrLf


            '------------------------------------------------------------------------
            'Grava os itens da nota
            '------------------------------------------------------------------------
            vItePro = 1
            ' The array starts with one slot. Each item enlarges it by one and fills the slot just
            ' below the upper bound, so the last slot stays empty.
            ReDim vMatItemVda(0)

            ' i is the child index in infNFe and becomes CodSeqInc, while vItePro is a separate
            ' item counter starting at 1.
            For i As Integer = 0 To vNodeinfNFe.ChildNodes.Count - 1
                If vNodeinfNFe.ChildNodes(i).Name = "det" Then

                    Dim vNodeAuxiliar2 As Xml.XmlNode = vNodeinfNFe.ChildNodes(i)
                    Dim vNodeProduto As Xml.XmlNode = gFunRetXML(vNodeAuxiliar2, "prod")
                    Dim vNodeImposto As Xml.XmlNode = gFunRetXML(vNodeAuxiliar2, "imposto")

                    Dim vCodigoInterno As String = Trim(gFunRetText(vNodeProduto, "cProd"))
                    Dim xProdNome As String = Trim(gFunRetText(vNodeProduto, "xProd"))
                    Dim xProdCFOP As String = gFunRetText(vNodeProduto, "CFOP")
                    Dim vUncom As String = Trim(gFunRetText(vNodeProduto, "uCom"))
                    Dim qCom As Decimal = Val(gFunRetText(vNodeProduto, "qCom"))
                    Dim vValUnCom As Decimal = Val(gFunRetText(vNodeProduto, "vUnCom"))
                    Dim vUnTrib As String = Trim(gFunRetText(vNodeProduto, "uTrib"))
                    Dim qTrib As Decimal = Val(gFunRetText(vNodeProduto, "qTrib"))
                    Dim vValUnTrib As Decimal = Val(gFunRetText(vNodeProduto, "vUnTrib"))
                    Dim vTotalMaterial As Decimal = Val(gFunRetText(vNodeProduto, "vProd"))
                    Dim vClasFiscal As String = gFunRetText(vNodeProduto, "NCM")
                    Dim vPedCodPed As String = gFunRetText(vNodeProduto, "xPed")
                    Dim vPedxItemPed As Integer = Val(gFunRetText(vNodeProduto, "nItemPed"))

                    Dim vValDesconto As Decimal = Val(gFunRetText(vNodeProduto, "vDesc"))
                    Dim vValFrete As Decimal = Val(gFunRetText(vNodeProduto, "vFrete"))
                    Dim vValSeguro As Decimal = Val(gFunRetText(vNodeProduto, "vSeg"))
                    Dim vValOutro As Decimal = Val(gFunRetText(vNodeProduto, "vOutro"))

                    Dim vNodeTmp As Xml.XmlNode = gFunRetXML(vNodeImposto, "ICMS")

                    Dim vOrigem As String
                    Dim vCST As String
                    Dim vAliICMS As Decimal
                    Dim vVlrBaseICMS As Decimal
                    Dim vVlrICMS As Decimal
                    Dim vAliICMSST As Decimal
                    Dim vVlrBaseICMSSTItem As Decimal
                    Dim vVlrICMSSTItem As Decimal

                    If Not vNodeTmp Is Nothing Then
                        ' The first child of ICMS supplies the values; without an ICMS group,
                        ' every value is empty or 0.
                        vNodeTmp = vNodeTmp.ChildNodes(0)
                        vOrigem = gFunRetText(vNodeTmp, "orig")
                        vCST = gFunRetText(vNodeTmp, "CST")
                        If vCST = "" Then
                            vCST = gFunRetText(vNodeTmp, "CSOSN")
                        End If
                        vAliICMS = Val(gFunRetText(vNodeTmp, "pICMS"))
                        vVlrBaseICMS = Val(gFunRetText(vNodeTmp, "vBC"))
                        vVlrICMS = Val(gFunRetText(vNodeTmp, "vICMS"))
                        vAliICMSST = Val(gFunRetText(vNodeTmp, "pICMSST"))
                        vVlrBaseICMSSTItem = Val(gFunRetText(vNodeTmp, "vBCST"))
                        vVlrICMSSTItem = Val(gFunRetText(vNodeTmp, "vICMSST"))
                    Else
                        vOrigem = ""
                        vCST = ""
                        vAliICMS = 0
                        vVlrBaseICMS = 0
                        vVlrICMS = 0
                        vAliICMSST = 0
                        vVlrBaseICMSSTItem = 0
                        vVlrICMSSTItem = 0
                    End If

                    vNodeTmp = gFunRetXML(vNodeImposto, "IPI")

                    Dim vEnqIPI As String
                    Dim vCSTIPI As String
                    Dim vAliIPI As Decimal
                    Dim vVlrBaseIPI As Decimal

                    If Not vNodeTmp Is Nothing Then

                        ' cEnq is read from IPI itself, while CST, rate and base come from its
                        ' last child.
                        vEnqIPI = gFunRetText(vNodeTmp, "cEnq")

                        vNodeTmp = vNodeTmp.LastChild

                        vCSTIPI = gFunRetText(vNodeTmp, "CST")
                        vAliIPI = Val(gFunRetText(vNodeTmp, "pIPI"))
                        vVlrBaseIPI = Val(gFunRetText(vNodeTmp, "vBC"))
                    Else
                        vEnqIPI = ""
                        vCSTIPI = ""
                        vAliIPI = 0
                        vVlrBaseIPI = 0
                    End If

                    vNodeTmp = gFunRetXML(vNodeImposto, "PIS")
                    ' PIS and COFINS are read through their first child; every det is expected to
                    ' carry both groups.
                    vNodeTmp = vNodeTmp.ChildNodes(0)

                    Dim vCSTPis As String = gFunRetText(vNodeTmp, "CST")
                    Dim vVlrBasePis As Decimal = Val(gFunRetText(vNodeTmp, "vBC"))
                    Dim vAliPis As Decimal = Val(gFunRetText(vNodeTmp, "pPIS"))

                    vNodeTmp = gFunRetXML(vNodeImposto, "COFINS")
                    vNodeTmp = vNodeTmp.ChildNodes(0)

                    Dim vCSTCofins As String = gFunRetText(vNodeTmp, "CST")
                    Dim vVlrBaseCofins As Decimal = Val(gFunRetText(vNodeTmp, "vBC"))
                    Dim vAliCofins As Decimal = Val(gFunRetText(vNodeTmp, "pCOFINS"))

                    Dim vRetCodPrd As String = ""
                    Dim vSeqRegPed As Integer
                    Dim vSeqRegIte As Integer
                    Dim vCodPrd As String
                    Dim vCodVar As String
                    Dim vCodInt As String
                    Dim vSeqAltItem As Integer = 0

                    ' Order number for FindItemPedCompra: the entry request's order code when one
                    ' was found. Otherwise it is xPed left-padded to 8 characters, e.g. "123"
                    ' becomes "00000123", and an xPed of 8 or more characters leaves it empty.
                    If vCodPedSol <> "" Then
                        vRetCodPrd = vCodPedSol
                    Else
                        If Trim(vPedCodPed) <> "" Then
                            If Len(Trim(vPedCodPed)) < 8 Then
                                vRetCodPrd = New String("0"c, 8 - Len(Trim(vPedCodPed))) & Trim(vPedCodPed)
                            End If
                        End If
                    End If

                    'Verifica se o CFOP é de entrada de devolução ou simples remessa
                    If (Mid(xProdCFOP, 1, 2) = "51" Or Mid(xProdCFOP, 1, 2) = "61" Or xProdCFOP = "5401" Or xProdCFOP = "5402" Or xProdCFOP = "5403" Or xProdCFOP = "5405" Or xProdCFOP = "6401" Or xProdCFOP = "6402" Or xProdCFOP = "6403" Or xProdCFOP = "6404") And InStr(vListaCFOP, xProdCFOP, CompareMethod.Text) = 0 Then
                        ' For example, CFOP "5102" starts with "51" and is not in vListaCFOP, so
                        ' the flag turns on; "1202" matches neither prefix nor the listed codes.
                        vFlaComboPed = True
                    End If

                    Dim vSQLComando As String
                    Dim vComando As SqlClient.SqlCommand
                    Dim vReaderTmp As SqlClient.SqlDataReader

                    ' Order matching runs only when the supplier has recent orders or a request
                    ' matched, and the flag is on. Otherwise the item gets the default product and
                    ' no order link.
                    If vTemPed = 1 And vFlaComboPed = True Then
                        vSQLComando = ""
                        vSQLComando &= "EXEC FindItemPedCompra "
                        vSQLComando &= "   @SeqEmp    = " & Trim(vSeqEmp) & ", "
                        vSQLComando &= "   @CodLoj    = " & Trim(vCodLoj) & ", "
                        vSQLComando &= "   @CodFor    = " & Trim(vCodFornec) & ", "
                        vSQLComando &= "   @TemPed    = " & Str(vTemPed) & " , "
                        vSQLComando &= "   @CodPed    = @p0 , "
                        vSQLComando &= "   @CodRef    = '" & gFunTrataAspa(vCodigoInterno) & "', "
                        vSQLComando &= "   @VlrUnit   = " & Str(vValUnCom) & ", "
                        vSQLComando &= "   @Qtde      = " & Str(qCom) & ", "
                        vSQLComando &= "   @DtaIni    = '" & Format(DateAdd("m", -3, vDtaEmis), "yyyyMMdd") & "', "
                        vSQLComando &= "   @DtaFim    = '" & Format(vDtaEmis, "yyyyMMdd") & "' " & vbCrLf
                        vComando = New SqlClient.SqlCommand(vSQLComando, vConex)
                        ' vConex is free here because lReader was closed. The order number is
                        ' bound as @p0.
                        vComando.Parameters.AddWithValue("@p0", Trim(vRetCodPrd))
                        vReaderTmp = vComando.ExecuteReader
                        If vReaderTmp.Read Then
                            vSeqRegPed = gFunMostra(vReaderTmp, "SeqRegPed", 0)
                            vSeqRegIte = gFunMostra(vReaderTmp, "SeqRegIte", 0)
                            vCodPrd = gFunMostra(vReaderTmp, "CodPrd", "")
                            vCodVar = gFunMostra(vReaderTmp, "CodVar", "")
                            vCodInt = gFunMostra(vReaderTmp, "CodInt", "")
                            ' The matched row's CodPed replaces the order number.
                            vRetCodPrd = gFunMostra(vReaderTmp, "CodPed", "")
                            If Trim(vCodPrd) = "" Then
                                vCodPrd = vCodProduSemRef
                            End If
                            If Trim(vCodInt) = "" Then
                                vCodInt = vCodProduSemRef
                            End If
                            If Trim(vCodVar) = "" Then
                                vCodVar = New String("0"c, Len(vVarFormat))
                            End If
                        Else
                            vSeqRegPed = 0
                            vSeqRegIte = 0
                            vRetCodPrd = ""
                            vCodInt = vCodProduSemRef
                            vCodPrd = vCodProduSemRef
                            vCodVar = New String("0"c, Len(vVarFormat))
                        End If
                        vReaderTmp.Close()
                        ' The first matched order is recorded; later, different orders do not
                        ' replace vNumSeqPed.
                        If vSeqRegPed <> 0 Then
                            If vNumSeqPed = 0 Then
                                vNumSeqPed = vSeqRegPed
                                vComboPedido = True
                            Else
                                If vNumSeqPed <> vSeqRegPed Then
                                    vComboPedido = False
                                End If
                            End If
                        End If
                    Else
                        vSeqRegPed = 0
                        vSeqRegIte = 0
                        vRetCodPrd = ""
                        vCodInt = vCodProduSemRef
                        vCodPrd = vCodProduSemRef
                        vCodVar = New String("0"c, Len(vVarFormat))
                    End If

                    vSeqAltItem = 0

                    ' Earlier items with the same product and variant are scanned, and vSeqAltItem
                    ' becomes the last one's CodMatSeq plus 1, or 0 for a first occurrence. Three
                    ' items of the same product and variant get 0, 1 and 2.
                    For j As Integer = 0 To UBound(vMatItemVda) - 1
                        If vMatItemVda(j).CodPrd = vCodPrd And vMatItemVda(j).CodVar = vCodVar Then
                            vSeqAltItem = vMatItemVda(j).CodMatSeq + 1
                        End If
                    Next

                    ReDim Preserve vMatItemVda(UBound(vMatItemVda) + 1)

                    vMatItemVda(UBound(vMatItemVda) - 1).CodPrd = vCodPrd
                    vMatItemVda(UBound(vMatItemVda) - 1).CodVar = vCodVar
                    vMatItemVda(UBound(vMatItemVda) - 1).CodMatSeq = vSeqAltItem

                    '----------------------------------------------
                    vSQL = ""
                    ' SeqOrdDoc is the item counter.
                    vSQL &= "SeqOrdDoc  = " & Trim(vItePro) & "  ;" & vbNullChar & "  "
                    vSQL &= "TipMov     = 'COMP' ;" & vbNullChar
                    vSQL &= "SeqEmp     = " & Trim(vSeqEmp) & " ;" & vbNullChar
                    vSQL &= "CodLoj     = " & Trim(vCodLoj) & " ;" & vbNullChar
                    vSQL &= "CodMov     = @CodDoc ;" & vbNullChar
                    vSQL &= "CodMat     = '" & vCodPrd & "' ;" & vbNullChar
                    vSQL &= "CodVar     = '" & vCodVar & "' ;" & vbNullChar
                    If Len(vCodigoInterno) > 40 Then
                        ' Codes longer than 40 characters keep their last 40.
                        vCodigoInterno = Mid(vCodigoInterno, Len(vCodigoInterno) - 40 + 1, 40)
                    End If
                    vSQL &= "CodRef     = '" & gFunTrataAspa(vCodigoInterno) & "' ;" & vbNullChar
                    vSQL &= "CodMovSeq  =  " & Str(0) & " ;" & vbNullChar
                    vSQL &= "CodMatSeq  =  " & Str(vSeqAltItem) & " ;" & vbNullChar
                    vSQL &= "CodSeqInc  =  " & Str(i) & " ;" & vbNullChar

                    If Len(xProdNome & " [" & vCodigoInterno & "]") > 128 Then
                        ' For example, the code "ABC" gives the suffix " [ABC]" of 6 characters. A
                        ' name that would push the total past 128 is cut to 120 characters, so the
                        ' description has 126.
                        xProdNome = Mid(xProdNome, 1, 128 - (Len(" [" & vCodigoInterno & "]") + 2))
                    End If

                    vSQL &= "Descricao  = '" & gFunTrataAspa(xProdNome & " [" & vCodigoInterno & "]") & "' ;" & vbNullChar
                    vSQL &= "SitTrib    = '" & gFunTrataAspa(Trim(vOrigem) & Trim(vCST)) & "' ;" & vbNullChar
                    vSQL &= "CodCfo     = '" & gFunTrataAspa(xProdCFOP) & "' ;" & vbNullChar
                    If Len(Trim(vUncom)) > 3 Then
                        ' The unit is cut to its first 3 characters.
                        vUncom = Mid(vUncom, 1, 3)
                    End If
                    vSQL &= "UN         = '" & gFunTrataAspa(vUncom) & "' ;" & vbNullChar
                    vSQL &= "VlrSemDesc = " & Str(vValUnCom) & " ;" & vbNullChar
                    vSQL &= "VlrUnit    = " & Str(vValUnCom) & " ;" & vbNullChar
                    vSQL &= "Qtde       = " & Str(qCom) & " ;" & vbNullChar
                    vSQL &= "VlrTotal   = " & Str(vTotalMaterial) & " ;" & vbNullChar
                    vSQL &= "VlrDesconto = " & Str(vValDesconto) & " ;" & vbNullChar
                    vSQL &= "VlrFrete   = " & Str(vValFrete) & " ;" & vbNullChar
                    vSQL &= "VlrSeguro  = " & Str(vValSeguro) & " ;" & vbNullChar
                    vSQL &= "VlrOutro   = " & Str(vValOutro) & " ;" & vbNullChar
                    vSQL &= "BasIPI     = " & Str(vVlrBaseIPI) & " ;" & vbNullChar
                    vSQL &= "PerIPI     = " & Str(vAliIPI) & " ;" & vbNullChar
                    vSQL &= "CstIPI     = '" & gFunTrataAspa(vCSTIPI) & "' ;" & vbNullChar
                    vSQL &= "EnqIPI     = '" & gFunTrataAspa(vEnqIPI) & "' ;" & vbNullChar

                    vSQL &= "UNTrib     = '" & gFunTrataAspa(vUnTrib) & "' ;" & vbNullChar
                    vSQL &= "QtdeTrib   = " & Str(qTrib) & " ;" & vbNullChar
                    vSQL &= "VlrUnitTrib  = " & Str(vValUnTrib) & " ;" & vbNullChar

                    vSQL &= "VlrBase    = " & Str(vVlrBaseICMS) & " ;" & vbNullChar
                    vSQL &= "VlrICMS    = " & Str(vVlrICMS) & " ;" & vbNullChar
                    vSQL &= "PerIcms    = " & Str(vAliICMS) & " ;" & vbNullChar
                    vSQL &= "VlrBaseSub = " & Str(vVlrBaseICMSSTItem) & " ;" & vbNullChar
                    vSQL &= "VlrICMSSub = " & Str(vVlrICMSSTItem) & " ;" & vbNullChar
                    vSQL &= "AliICMSST  = " & Str(vAliICMSST) & " ;" & vbNullChar

                    vSQL &= "AliPIS     = " & Str(vAliPis) & " ;" & vbNullChar
                    vSQL &= "CstPIS     = '" & gFunTrataAspa(vCSTPis) & "' ;" & vbNullChar
                    vSQL &= "BasPIS     = " & Str(vVlrBasePis) & " ;" & vbNullChar
                    vSQL &= "AliCofins  = " & Str(vAliCofins) & " ;" & vbNullChar
                    vSQL &= "CstCOF     = '" & gFunTrataAspa(vCSTCofins) & "' ;" & vbNullChar
                    vSQL &= "BasCOF     = " & Str(vVlrBaseCofins) & " ;" & vbNullChar

                    vSQL &= "ClaFisExt  = '" & gFunTrataAspa(vClasFiscal) & "' ;" & vbNullChar

                    ' Both order keys are 0 when no order matched.
                    vSQL &= "SeqRegPedCpa  = " & Str(vSeqRegPed) & " ;" & vbNullChar
                    vSQL &= "SeqRegIteCpa  = " & Str(vSeqRegIte) & " ;" & vbNullChar

                    vSQL &= "xPed = '" & gFunTrataAspa(vPedCodPed) & "' ;" & vbNullChar
                    vSQL &= "nItemPed = " & Str(vPedxItemPed) & " ;" & vbNullChar

                    vSQL &= "DtaAdi     = getdate() ;" & vbNullChar
                    vSQL &= "UserID     = '" & gsUserId & "' ;" & vbNullChar
                    vSQL &= "PerDesc    = 0 ;" & vbNullChar


                    '*******
                    'INSERIR
                    '*******

                    If vCodPrd = vCodProduSemRef Then
                        ' Items on the default product cannot be told apart by product, so SeqAlt
                        ' takes the item counter and serves as the key. The item with the same
                        ' counter value is updated, otherwise a new row is inserted.
                        vSQL &= "SeqAlt     = " & Str(vItePro) & " ;" & vbNullChar
                        vSQL &= "FlaDesLiv  = 1 ;" & vbNullChar

                        vQuery = vQuery & "IF EXISTS( SELECT TipMov FROM stMovItemVda WHERE "
                        vQuery = vQuery & "         TipMov = 'COMP' AND "
                        vQuery = vQuery & "         SeqEmp = " & Trim(vSeqEmp) & " AND "
                        vQuery = vQuery & "         CodLoj = " & Trim(vCodLoj) & " AND "
                        vQuery = vQuery & "         CodMov = @CodDoc AND "
                        vQuery = vQuery & "         CodMat = '" & vCodPrd & "' AND "
                        vQuery = vQuery & "         CodVar = '" & vCodVar & "' AND "
                        vQuery = vQuery & "         SeqAlt     = " & Str(vItePro) & " ) " & vbCrLf
                        vQuery = vQuery & "   UPDATE "
                        vQuery = vQuery & "      stMovItemVda "
                        vQuery = vQuery & "   SET "
                        vQuery = vQuery & "      " & gFunInsertUpdate2(vSQL, 1) & " "
                        vQuery = vQuery & "   WHERE "
                        vQuery = vQuery & "      TipMov = 'COMP' AND "
                        vQuery = vQuery & "      SeqEmp = " & Trim(vSeqEmp) & " AND "
                        vQuery = vQuery & "      CodLoj = " & Trim(vCodLoj) & " AND "
                        vQuery = vQuery & "      CodMov = @CodDoc AND "
                        vQuery = vQuery & "      CodMat = '" & vCodPrd & "' AND "
                        vQuery = vQuery & "      CodVar = '" & vCodVar & "' AND "
                        vQuery = vQuery & "      SeqAlt = " & Str(vItePro) & "  " & vbCrLf
                        vQuery = vQuery & "ELSE " & vbCrLf
                        vQuery = vQuery & "   INSERT INTO stMovItemVda  " & gFunInsertUpdate2(vSQL, 0) & " " & vbCrLf

                    Else
                        ' Items with another product code use SeqAlt 0 and are keyed by CodMatSeq,
                        ' so a second import updates each occurrence in place.
                        vSQL &= "SeqAlt     = @SeqAlt ;" & vbNullChar
                        vSQL &= "FlaDesLiv  = 0 ;" & vbNullChar

                        vQuery = vQuery & "IF NOT EXISTS (   "
                        vQuery = vQuery & "                SELECT "
                        vQuery = vQuery & "                   SeqEmp "
                        vQuery = vQuery & "                FROM "
                        vQuery = vQuery & "                   stMovItemVda "
                        vQuery = vQuery & "                WHERE  "
                        vQuery = vQuery & "                   TipMov = 'COMP' AND "
                        vQuery = vQuery & "                   SeqEmp = " & Trim(vSeqEmp) & " AND "
                        vQuery = vQuery & "                   CodLoj = " & Trim(vCodLoj) & " AND "
                        vQuery = vQuery & "                   CodMov = @CodDoc AND "
                        vQuery = vQuery & "                   CodMat = '" & vCodPrd & "' AND "
                        vQuery = vQuery & "                   CodVar = '" & vCodVar & "' AND "
                        vQuery = vQuery & "                   CodMatSeq  =  " & Str(vSeqAltItem) & " ) " & vbCrLf
                        vQuery = vQuery & "   BEGIN  "
                        vQuery = vQuery & "   INSERT INTO stMovItemVda  " & gFunInsertUpdate2(vSQL, 0) & " " & vbCrLf
                        vQuery = vQuery & "   END  "
                        vQuery = vQuery & "ELSE" & vbCrLf
                        vQuery = vQuery & "   UPDATE "
                        vQuery = vQuery & "      stMovItemVda "
                        vQuery = vQuery & "   SET "
                        vQuery = vQuery & "     " & gFunInsertUpdate2(vSQL, 1) & " "
                        vQuery = vQuery & "   WHERE  "
                        vQuery = vQuery & "       TipMov = 'COMP' AND "
                        vQuery = vQuery & "       SeqEmp = " & Trim(vSeqEmp) & " AND "
                        vQuery = vQuery & "       CodLoj = " & Trim(vCodLoj) & " AND "
                        vQuery = vQuery & "       CodMov = @CodDoc AND "
                        vQuery = vQuery & "       CodMat = '" & vCodPrd & "' AND "
                        vQuery = vQuery & "       CodVar = '" & vCodVar & "' AND "
                        vQuery = vQuery & "       CodMatSeq  =  " & Str(vSeqAltItem) & " " & vbCrLf
                    End If

                    vItePro = vItePro + 1

                End If
            Next

            ' GravaControle receives the note's SeqReg; SysControle is read back for this session
            ' after the batch.
            vQuery = vQuery & "EXEC GravaControle @Identidade = @SeqReg "
            vQuery = vQuery & "FIM:  "

            ' The whole batch runs as one command with the parameters added while the header was
            ' built.
            If gFunExeSQL(vConex, vQuery, True, vMSGErroTmp, lPar) Then

                vSeqReg = 0
                vQuery = ""

                vQuery &= "SELECT "
                vQuery &= "   SysControle.Identidade AS SeqReg "
                vQuery &= "FROM "
                vQuery &= "   SysControle "
                vQuery &= "WHERE "
                ' @@SPID identifies the server session. Reading on the same vConex matches the
                ' session that ran GravaControle.
                vQuery &= "   SysControle.SPID = @@SPID "

                If gSubOpenDynaset(vConex, vQuery, lReader) Then
                    If lReader.Read Then
                        vSeqReg = gFunMostra(lReader, "SeqReg", 0)
                    End If
                    lReader.Close()
                End If

            Else
                vMSGErro = "Erro: " & vMSGErroTmp
                vConex.Close()
                Return False
            End If

            ' Parcels and order adjustments need the SeqReg. If none was read back they are
            ' skipped and True is still returned.
            If vSeqReg <> 0 Then

                'Busca os dados de duplicata
                'Inclui condições de pagamento da Nota Fiscal
                '*********************************************************
                If vSeqRegHis = 0 And vSeqRegBdg = 0 Then
                    vQuery = "SELECT A.SeqReg, A.SeqBudget FROM SysHistorico A WHERE A.CodSys = 'CPACPA' "
                    If gSubOpenDynaset(gDbSys, vQuery, lReader) Then
                        If lReader.Read Then
                            vSeqRegHis = gFunMostra(lReader, "SeqReg", 0)
                            vSeqRegBdg = gFunMostra(lReader, "SeqBudget", 0)
                        End If
                        lReader.Close()
                    End If
                End If

                Dim vNodeCobr As Xml.XmlNode = lXML.GetElementsByTagName("cobr").Item(0)
                If Not vNodeCobr Is Nothing Then

                    Dim vTotAutValDup As Single = 0
                    ' Counts every child of cobr, including fat. With one fat followed by three
                    ' dup, ObsComp reads "Par. 2 de 4" to "Par. 4 de 4" and NumPar is 1 to 3.
                    Dim vQtdDup As Integer = vNodeCobr.ChildNodes.Count
                    For vdup As Integer = 0 To vNodeCobr.ChildNodes.Count - 1
                        If vNodeCobr.ChildNodes(vdup).Name = "fat" Then

                            Dim vNodeTmp2 As Xml.XmlNode = vNodeCobr.ChildNodes(vdup)
                            vCodFat = Trim(gFunRetText(vNodeTmp2, "nFat"))

                        ElseIf vNodeCobr.ChildNodes(vdup).Name = "dup" Then

                            Dim vNodeTmp2 As Xml.XmlNode = vNodeCobr.ChildNodes(vdup)

                            Dim vDtaVenc As String = gFunRetText(vNodeTmp2, "dVenc")

                            vSQL = ""
                            lPar.Clear()
                            vSQL &= "    TipMov      = 'NFCP' ;" & vbNullChar
                            vSQL &= "    SeqDoc      = " & Str(vSeqReg) & " ;" & vbNullChar

                            Dim vCodDocCtr As String = Trim(gFunRetText(vNodeTmp2, "nDup"))

                            ' CodDoc is the fat number, a hyphen and the parcel number without
                            ' leading zeros, e.g. nFat "123" with nDup "002" gives "123-2". With
                            ' no fat read yet, vCodFat is Nothing and the result is "-2".
                            vCodDocCtr = vCodFat & "-" & Trim(Val(vCodDocCtr))

                            If Len(vCodDocCtr) > 10 Then
                                ' Longer values keep their last 10 characters, e.g.
                                ' "1234567890-12" becomes "4567890-12".
                                vCodDocCtr = Mid(vCodDocCtr, Len(vCodDocCtr) - 10 + 1, 10)
                            End If

                            vSQL &= "CodDoc = " & mFunPar(lPar, vCodDocCtr) & " ;" & vbNullChar
                            If vDtaVenc <> "" Then
                                ' A parcel without dVenc falls due on the emission date.
                                vSQL &= "DtaVenc = '" & Format(DateSerial(Mid(vDtaVenc, 1, 4), Mid(vDtaVenc, 6, 2), Mid(vDtaVenc, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar
                            Else
                                vSQL &= "DtaVenc = '" & Format(DateSerial(Mid(vDtaEmissao, 1, 4), Mid(vDtaEmissao, 6, 2), Mid(vDtaEmissao, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar
                            End If

                            vSQL &= "DtaPrePag = '" & Format(DateSerial(Mid(vDtaEmissao, 1, 4), Mid(vDtaEmissao, 6, 2), Mid(vDtaEmissao, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar

                            vSQL &= "VlrTotal = " & Str(Val(gFunRetText(vNodeTmp2, "vDup"))) & " ;" & vbNullChar
                            vSQL &= "DtaEnt      = '" & Format(DateSerial(Mid(vDtaEmissao, 1, 4), Mid(vDtaEmissao, 6, 2), Mid(vDtaEmissao, 9, 2)), "yyyyMMdd") & "' ;" & vbNullChar
                            vSQL &= "NumPar      = " & Trim(vdup) & " ;" & vbNullChar
                            vSQL &= "Observacao  = 'Pagto NF: " & gFunRetornaNumero(vCodigoNF) & "' ;" & vbNullChar
                            vSQL &= "ObsComp     = 'Par. " & Trim(vdup + 1) & " de " & Trim(Str(vQtdDup)) & "' ;" & vbNullChar

                            ' FlaConciliado is 1 in both modes; FlaMultiplo is 1 outside per-store
                            ' mode and 0 inside it.
                            If vFlaTiara = 0 Then
                                vSQL &= "FlaConciliado = 1 ;" & vbNullChar
                                vSQL &= "FlaMultiplo = 1 ;" & vbNullChar
                            Else
                                vSQL &= "FlaConciliado = 1 ;" & vbNullChar
                                vSQL &= "FlaMultiplo = 0 ;" & vbNullChar
                            End If

                            If vSeqRegBdg <> 0 Then
                                vSQL &= "SeqBudget   = " & Str(vSeqRegBdg) & " ;" & vbNullChar
                            End If
                            If vSeqRegHis <> 0 Then
                                vSQL &= "SeqHis      = " & Str(vSeqRegHis) & " ;" & vbNullChar
                            End If
                            vSQL &= "FlaSys      = 1 ;" & vbNullChar
                            vSQL &= "FlaDC       = 'D' ;" & vbNullChar
                            vSQL &= "SeqEmp      = " & Trim(vSeqEmp) & " ;" & vbNullChar
                            vSQL &= "TipPag      = 5 ;" & vbNullChar
                            vSQL &= "FlaPag      = 0 ;" & vbNullChar
                            vSQL &= "TipCtaDB    = 'RS' ;" & vbNullChar
                            vSQL &= "CodGrpCtaDB = '05' ;" & vbNullChar

                            ' The debit account code is the store and the credit account code is
                            ' the supplier.
                            vSQL &= "CodCtaDB    = " & Trim(vCodLoj) & " ;" & vbNullChar

                            vSQL &= "TipCtaCR    = 'CP' ;" & vbNullChar
                            vSQL &= "CodGrpCtaCR = '03' ;" & vbNullChar
                            vSQL &= "CodCtaCR    = " & Str(vCodFornec) & " ;" & vbNullChar

                            ' In per-store mode parcels go to FinMovPagamento only when a request
                            ' matched, otherwise to the _temp table. Outside it they go to
                            ' FinMovPagamento, followed by ProcRateiaPedCpa, when the supplier
                            ' integrates and the flag is on, otherwise to _temp for
                            ' mSubIntegraNFeCpa.
                            If vFlaTiara <> 0 Then
                                If vBaixaNF = True Then
                                    vQuery = "INSERT INTO FinMovPagamento " & gFunInsertUpdate2(vSQL, 0) & " "
                                Else
                                    vQuery = "INSERT INTO FinMovPagamento_temp " & gFunInsertUpdate2(vSQL, 0) & " "
                                End If
                            Else
                                If vFlaIntegraNFe = True And vFlaComboPed = True Then
                                    vQuery = "INSERT INTO FinMovPagamento " & gFunInsertUpdate2(vSQL, 0) & " "
                                    vQuery = vQuery & "EXEC ProcRateiaPedCpa  @TipMov = 'NFCP', @SeqDoc = " & Str(vSeqReg) & ",@NumPar  = " & Trim(vdup) & " "
                                Else
                                    vQuery = "INSERT INTO FinMovPagamento_temp " & gFunInsertUpdate2(vSQL, 0) & " "
                                End If
                            End If
                            If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp, lPar) Then
                                vMSGErro = "FinMovPagamento: " & vMSGErroTmp
                                vConex.Close()
                                Return False
                            End If

                        End If

                    Next

                End If

                ' The order payment adjustment runs only when an item matched an order and the
                ' flag is on. Outside per-store mode it uses AcertaPagtoPedCpa. In per-store mode
                ' it deletes unpaid ENTR payments of linked orders, and only when a request
                ' matched.
                If vNumSeqPed <> 0 And vFlaComboPed = True Then
                    If vFlaTiara = 0 Then
                        vQuery = "EXEC AcertaPagtoPedCpa @SeqRegNFe = " & Str(vSeqReg) & " "
                        If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp) Then
                            vMSGErro = "AcertaPagtoPedCpa: " & vMSGErroTmp
                            vConex.Close()
                            Return False
                        End If
                    Else
                        If vBaixaNF = True Then

                            vQuery = ""
                            vQuery &= "DECLARE "
                            vQuery &= "   @SeqRegPedCpa INTEGER "
                            vQuery &= "DECLARE Cur_AcePagtoPedCpa CURSOR FOR "
                            vQuery &= "   SELECT B.SeqRegPedCpa "
                            vQuery &= "   FROM StMovNotaCpa A "
                            vQuery &= "        left join StMovItemVda B on B.TipMov = 'COMP' and B.SeqEmp = A.SeqEmp and B.CodLoj = A.CodLoj and B.CodMov = A.CodMov  "
                            vQuery &= "        left join StMovPedCompra C on C.SeqReg = B.SeqRegPedCpa  "
                            vQuery &= "   WHERE  "
                            vQuery &= "        A.SeqReg = " & Str(vSeqReg) & " "
                            vQuery &= "OPEN Cur_AcePagtoPedCpa "
                            vQuery &= "FETCH NEXT FROM Cur_AcePagtoPedCpa INTO @SeqRegPedCpa "
                            vQuery &= "WHILE (@@FETCH_STATUS <> -1) "
                            vQuery &= "   BEGIN "
                            vQuery &= "   DELETE FinMovPagamento WHERE TipMov = 'ENTR' and SeqDoc = @SeqRegPedCpa and coalesce(FlaPag,0) = 0 "
                            vQuery &= "   FETCH NEXT FROM Cur_AcePagtoPedCpa INTO @SeqRegPedCpa "
                            vQuery &= "   END "
                            vQuery &= "DEALLOCATE Cur_AcePagtoPedCpa"
                            If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp) Then
                                vMSGErro = "AcertaPagtoPedCpa: " & vMSGErroTmp
                                vConex.Close()
                                Return False
                            End If
                        End If
                    End If

                End If

                ' FlaTemp ends as 0 when payments were settled against orders: an order matched
                ' with the flag on, or a request matched in per-store mode. Otherwise it is 1,
                ' leaving the note for mSubIntegraNFeCpa.
                If vFlaTiara = 0 Then
                    If vNumSeqPed <> 0 And vFlaComboPed = True Then
                        vQuery = "UPDATE stMovNotaCpa SET FlaTemp = 0 WHERE SeqReg = " & Trim(vSeqReg) & " "
                    Else
                        vQuery = "UPDATE stMovNotaCpa SET FlaTemp = 1 WHERE SeqReg = " & Trim(vSeqReg) & " "
                    End If
                Else
                    If vBaixaNF = True Then
                        vQuery = "UPDATE stMovNotaCpa SET FlaTemp = 0 WHERE SeqReg = " & Trim(vSeqReg) & " "
                    Else
                        vQuery = "UPDATE stMovNotaCpa SET FlaTemp = 1 WHERE SeqReg = " & Trim(vSeqReg) & " "
                    End If
                End If

                If Not gFunExeSQL(vConex, vQuery, True, vMSGErroTmp) Then
                    vMSGErro = "stMovNotaCpa: " & vMSGErroTmp
                    vConex.Close()
                    Return False
                End If

            End If

            lXML = Nothing
        Else
            lXML = Nothing
        End If

        vConex.Close()
        Return True

    End Function

    ''' <summary>
    ''' Records an event file for a sale note. It reads the key and event data from procEventoNFe
    ''' and flags the note cancelled for a cancellation. It stores the event once per note, tpEvento
    ''' and nSeqEvento, then calls mSubGravaXMLNFEvento with the event's SeqReg. It returns True
    ''' also when the file has no key or the note is not found, and False only when the connection
    ''' or the event insert fails.
    ''' </summary>
    Public Function mSubEventoNFeVenda(ByRef vFileName As String, ByRef vMSGErro As String)
        Dim vSeqRegNota As Integer
        Dim lXML As New Xml.XmlDocument
        ' The file is loaded before the connection is opened.
        lXML.Load(vFileName)

        Dim vConex As New SqlClient.SqlConnection

        Try
            vConex = New SqlClient.SqlConnection(gConnectSys)
            vConex.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            Return False
        End Try

        Dim lReader As SqlClient.SqlDataReader = Nothing
        Dim lPar As New List(Of Object)

        Dim vChaveAcessoID As String
        Dim vQuery As String

        'Pega o xml do evento
        Dim lNode As Xml.XmlNode

        vChaveAcessoID = ""

        lNode = lXML.GetElementsByTagName("procEventoNFe").Item(0)
        lNode = gFunRetXML(lNode, "evento")
        lNode = gFunRetXML(lNode, "infEvento")

        ' Without a key nothing is written and the function returns True.
        vChaveAcessoID = gFunRetText(lNode, "chNFe")

        If vChaveAcessoID <> "" Then

            Dim vTpEvento As String
            Dim vNSeqEvento As Integer
            Dim vDtaEvento As String
            Dim vXCorrecao As String
            Dim vDescEvento As String

            Dim vCStat As String
            Dim vXMotivo As String
            Dim vNProt As String
            Dim vDhRegEvento As String

            vTpEvento = gFunRetText(lNode, "tpEvento")        'Tipo do Evento de NFe
            ' Val gives 0 when the sequence is missing.
            vNSeqEvento = Val(gFunRetText(lNode, "nSeqEvento"))  'Sequencia do Evento

            vDtaEvento = gFunRetText(lNode, "dhEvento")

            lNode = gFunRetXML(lNode, "detEvento")

            vDescEvento = gFunRetText(lNode, "descEvento")        'Detalhamento do Evento
            ' For a cancellation the text comes from xJust, otherwise from xCorrecao. UCase on
            ' both sides makes the match case-insensitive.
            vXCorrecao = gFunRetText(lNode, IIf(UCase(vDescEvento) = UCase("Cancelamento"), "xJust", "xCorrecao"))       'Justificativa do Cancelamento ou texto da Carta de Correção


            lNode = lXML.GetElementsByTagName("procEventoNFe").Item(0)
            lNode = gFunRetXML(lNode, "retEvento")
            ' Status, protocol and registration time come from retEvento/infEvento, a sibling of
            ' evento.
            lNode = gFunRetXML(lNode, "infEvento")

            vCStat = gFunRetText(lNode, "cStat")
            vXMotivo = gFunRetText(lNode, "xMotivo")
            vNProt = gFunRetText(lNode, "nProt")
            vDhRegEvento = gFunRetText(lNode, "dhRegEvento")

            If UCase(vDescEvento) = UCase("Cancelamento") Then
                vQuery = ""
                vQuery &= "UPDATE "
                vQuery &= "   stMovNotaVda "
                vQuery &= "SET "
                vQuery &= "   FlaCanc = 1 "
                vQuery &= "WHERE "
                vQuery &= "   ChaveAcesso = " & mFunPar(lPar, vChaveAcessoID) & " "
                ' A failed cancellation update only sets the message; processing continues, and
                ' the function can still return True.
                If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                    vMSGErro = "Importa XML (StMovNotaVda6)" & vMSGErro
                End If
            End If

            ' lPar is not cleared, so the key becomes the next @p number.
            vQuery = "SELECT SeqReg FROM StMovNotaVda WHERE ChaveAcesso = " & mFunPar(lPar, vChaveAcessoID) & " "
            If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                If lReader.Read Then
                    vSeqRegNota = gFunMostra(lReader, "SeqReg", 0)
                End If
                lReader.Close()
            End If

            ' If no sale note has this key, the event is not stored.
            If vSeqRegNota <> 0 Then

                vQuery = ""
                lPar.Clear()
                ' An event is stored once per note, event type and sequence.
                vQuery = vQuery & "IF NOT EXISTS (SELECT * FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Trim(vSeqRegNota) & " AND tpEvento= " & mFunPar(lPar, vTpEvento) & " AND  nSeqEvento = " & Trim(vNSeqEvento) & " ) "
                vQuery &= "   INSERT INTO StMovNotaVdaEvento "
                vQuery &= "       (SeqRegNFe, "
                vQuery &= "        nSeqEvento, "
                vQuery &= "        dhEvento, "
                vQuery &= "        xCorrecao, "
                vQuery &= "        descEvento, "
                vQuery &= "        tpEvento, "
                vQuery &= "        cStat, "
                vQuery &= "        xMotivo, "
                vQuery &= "        nProt, "
                vQuery &= "        dhRegEvento, "
                vQuery &= "        FlaOK) "
                vQuery &= "   VALUES "
                vQuery &= "       (" & Trim(vSeqRegNota) & ", "
                vQuery &= "        " & Trim(vNSeqEvento) & ", "
                ' DateTime.Parse converts a text with a UTC offset to local time; the format keeps
                ' minutes and drops seconds.
                vQuery &= "        '" & Format(DateTime.Parse(vDtaEvento), "yyyyMMdd HH:mm") & "', "
                vQuery &= "        '" & gFunTrataAspa(vXCorrecao) & "', "
                vQuery &= "        '" & gFunTrataAspa(vDescEvento) & "', "
                vQuery &= "        " & mFunPar(lPar, vTpEvento) & ", "
                vQuery &= "        " & mFunPar(lPar, vCStat) & ", "
                vQuery &= "        " & mFunPar(lPar, vXMotivo) & ", "
                vQuery &= "        " & mFunPar(lPar, vNProt) & ", "
                vQuery &= "        '" & Format(DateTime.Parse(vDhRegEvento), "yyyyMMdd HH:mm") & "', "
                vQuery &= "        1)"

                If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                    vMSGErro = "Importa XML (StMovNotaVdaEvento) " & vMSGErro
                    vConex.Close()
                    Return False
                End If

                Dim vSeqRegEvento As Integer = 0

                ' The event's SeqReg is read back whether it was inserted now or on an earlier
                ' run.
                vQuery = "SELECT SeqReg FROM StMovNotaVdaEvento WHERE SeqRegNFe = " & Trim(vSeqRegNota) & " AND tpEvento= " & mFunPar(lPar, vTpEvento) & " AND  nSeqEvento = " & Trim(vNSeqEvento) & " "

                If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                    If lReader.Read Then
                        vSeqRegEvento = gFunMostra(lReader, "SeqReg", 0)
                    End If
                    lReader.Close()
                End If

                '--------------------------------------------------------------------------
                'Envia para a base de dados o arquivo do xml original
                If vSeqRegEvento <> 0 Then
                    mSubGravaXMLNFEvento(vSeqRegEvento, vFileName)
                End If

            End If

        End If

        vConex.Close()
        Return True

    End Function

    ''' <summary>
    ''' Records an event for a purchase note, keyed by access key rather than by note SeqReg, from
    ''' either a procEventoNFe file or a resEvento file. For a cancellation it flags stMovNotaCpa
    ''' and deletes the note's FinMovPagamento parcels. The event is stored once per key, tpEvento
    ''' and nSeqEvento, and its file is passed to mSubGravaXMLNFEventoCpa. It returns False on
    ''' connection, cancellation-update or event-insert failure.
    ''' </summary>
    Public Function mSubEventoNFeCompra(ByRef vFileName As String, ByRef vMSGErro As String)
        Dim lXML As New Xml.XmlDocument
        lXML.Load(vFileName)

        Dim vConex As New SqlClient.SqlConnection

        Try
            vConex = New SqlClient.SqlConnection(gConnectSys)
            vConex.Open()
        Catch lExce As Exception
            vMSGErro = lExce.Message
            Return False
        End Try

        Dim lReader As SqlClient.SqlDataReader = Nothing
        Dim lPar As New List(Of Object)
        Dim vChaveAcessoID As String
        Dim vQuery As String

        'Pega o xml do evento
        Dim lNode As Xml.XmlNode
        vChaveAcessoID = ""

        Dim vReprovado As Boolean = False

        lNode = lXML.GetElementsByTagName("procEventoNFe").Item(0)
        ' Without procEventoNFe the resEvento element is read instead and vReprovado is set. Only
        ' key, type, sequence, date and xEvento are taken then, and the return fields stay empty.
        If lNode Is Nothing Then
            lNode = lXML.GetElementsByTagName("resEvento").Item(0)
            vReprovado = True
        Else
            Try
                lNode = gFunRetXML(lNode, "evento")
                lNode = gFunRetXML(lNode, "infEvento")
                vReprovado = False
            Catch ex As Exception
                vMSGErro = ex.Message
                vConex.Close()
                Return False
            End Try
        End If

        vChaveAcessoID = gFunRetText(lNode, "chNFe")

        If vChaveAcessoID <> "" Then

            Dim vCStat As String = ""
            Dim vXMotivo As String = ""
            Dim vNProt As String = ""
            Dim vDescEvento As String = ""
            Dim vDhRegEvento As String = ""
            Dim vINFCpl As String = ""

            Dim vTpEvento As String = gFunRetText(lNode, "tpEvento")
            Dim vNSeqEvento As Integer = Val(gFunRetText(lNode, "nSeqEvento"))
            Dim vDtaEvento As String = gFunRetText(lNode, "dhEvento")

            If vReprovado = True Then

                vDescEvento = gFunRetText(lNode, "xEvento")
                vINFCpl = ""

            Else

                lNode = gFunRetXML(lNode, "detEvento")
                vDescEvento = gFunRetText(lNode, "descEvento")
                ' Option Compare Text makes this "=" ignore case.
                If vDescEvento = "Cancelamento" Then
                    vINFCpl = gFunRetText(lNode, "xJust")
                Else
                    vINFCpl = gFunRetText(lNode, "xCorrecao")
                End If

                lNode = lXML.GetElementsByTagName("procEventoNFe").Item(0)
                lNode = gFunRetXML(lNode, "retEvento")
                lNode = gFunRetXML(lNode, "infEvento")
                vCStat = gFunRetText(lNode, "cStat")
                vXMotivo = gFunRetText(lNode, "xMotivo")
                vNProt = gFunRetText(lNode, "nProt")
                vDhRegEvento = gFunRetText(lNode, "dhRegEvento") 'Retorno para Data

            End If


            If UCase(vDescEvento) = UCase("Cancelamento") Then

                Dim vSeqRegNF As Integer = 0

                vQuery = ""
                vQuery = vQuery & "UPDATE "
                vQuery = vQuery & "   stMovNotaCpa "
                vQuery = vQuery & "SET "
                vQuery = vQuery & "   FlaCanc = 1 "
                vQuery = vQuery & "WHERE "
                vQuery = vQuery & "   ChaveAcesso = " & mFunPar(lPar, vChaveAcessoID) & " "
                If Not gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then
                    vMSGErro = "Importa XML (StMovNotaVda6)" & vMSGErro
                    vConex.Close()
                    Return False
                End If

                vQuery = ""
                vQuery = vQuery & "SELECT SeqReg FROM stMovNotaCpa WHERE ChaveAcesso = " & mFunPar(lPar, vChaveAcessoID) & " "
                If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                    If lReader.Read Then
                        vSeqRegNF = gFunMostra(lReader, "SeqReg", 0)
                    End If
                    lReader.Close()
                End If

                If vSeqRegNF <> 0 Then

                    vQuery = ""
                    ' A cursor deletes, row by row, every FinMovPagamento row with TipMov 'NFCP'
                    ' for this note, paid or not; the result is ignored. FinMovPagamento_temp rows
                    ' are not touched.
                    vQuery = vQuery & "DECLARE DelPagComp CURSOR "
                    vQuery = vQuery & "     FOR SELECT "
                    vQuery = vQuery & "            * "
                    vQuery = vQuery & "         FROM "
                    vQuery = vQuery & "            FinMovPagamento  "
                    vQuery = vQuery & "         WHERE "
                    vQuery = vQuery & "            TipMov = 'NFCP' AND "
                    vQuery = vQuery & "            SeqDoc = " & Str(vSeqRegNF) & " "
                    vQuery = vQuery & "OPEN DelPagComp "
                    vQuery = vQuery & "FETCH NEXT FROM DelPagComp "
                    vQuery = vQuery & "WHILE (@@FETCH_STATUS <> -1) "
                    vQuery = vQuery & "   BEGIN "
                    vQuery = vQuery & "   DELETE FinMovPagamento WHERE CURRENT OF DelPagComp "
                    vQuery = vQuery & "   FETCH NEXT FROM DelPagComp "
                    vQuery = vQuery & "   END "
                    vQuery = vQuery & "DEALLOCATE DelPagComp"
                    Call gFunExeSQL(vConex, vQuery, False, "")

                End If

            End If

            vQuery = ""
            lPar.Clear()
            vQuery = vQuery & "IF NOT EXISTS (SELECT * FROM StMovNotaCpaEvento WHERE ChaveAcesso = " & mFunPar(lPar, Trim(vChaveAcessoID)) & " AND tpEvento= " & mFunPar(lPar, vTpEvento) & " AND  nSeqEvento = " & Trim(vNSeqEvento) & " ) "
            vQuery &= "   INSERT INTO StMovNotaCpaEvento "
            vQuery &= "       (ChaveAcesso, "
            vQuery &= "        nSeqEvento, "
            vQuery &= "        dhEvento, "
            vQuery &= "        xCorrecao, "
            vQuery &= "        descEvento, "
            vQuery &= "        tpEvento, "
            vQuery &= "        cStat, "
            vQuery &= "        xMotivo, "
            vQuery &= "        nProt, "
            ' The dhRegEvento column is listed only when there is a value for it, keeping the
            ' column and value lists aligned.
            If vDhRegEvento <> "" Then
                vQuery &= "        dhRegEvento, "
            End If
            vQuery &= "        FlaOK) "
            vQuery &= "   VALUES "
            vQuery &= "       (" & mFunPar(lPar, Trim(vChaveAcessoID)) & ", "
            vQuery &= "        " & Trim(vNSeqEvento) & ", "
            vQuery &= "        '" & Format(DateTime.Parse(vDtaEvento), "yyyyMMdd HH:mm") & "', "

            vQuery = vQuery & "        '" & gFunTrataAspa(vINFCpl) & "', "
            vQuery = vQuery & "        '" & gFunTrataAspa(vDescEvento) & "', "
            vQuery = vQuery & "        " & mFunPar(lPar, vTpEvento) & ", "
            vQuery = vQuery & "        " & mFunPar(lPar, vCStat) & ", "
            vQuery = vQuery & "        " & mFunPar(lPar, vXMotivo) & ", "
            vQuery = vQuery & "        " & mFunPar(lPar, vNProt) & ", "
            If vDhRegEvento <> "" Then
                vQuery = vQuery & "        '" & Format(DateTime.Parse(vDhRegEvento), "yyyyMMdd HH:mm") & "', "
            End If
            vQuery &= "        1)"

            ' On success the event's SeqReg is read back, whether it was inserted now or earlier.
            If gFunExeSQL(vConex, vQuery, True, vMSGErro, lPar) Then

                Dim vSeqRegEvento As Integer = 0

                vQuery = "SELECT SeqReg FROM StMovNotaCpaEvento WHERE ChaveAcesso = " & mFunPar(lPar, Trim(vChaveAcessoID)) & " AND tpEvento= " & mFunPar(lPar, vTpEvento) & " AND  nSeqEvento = " & Trim(vNSeqEvento) & " "

                If gSubOpenDynaset(vConex, vQuery, lReader, lPar) Then
                    If lReader.Read Then
                        vSeqRegEvento = gFunMostra(lReader, "SeqReg", 0)
                    End If
                    lReader.Close()
                End If

                '--------------------------------------------------------------------------
                'Envia para a base de dados o arquivo do xml original
                If vSeqRegEvento <> 0 Then
                    mSubGravaXMLNFEventoCpa(vSeqRegEvento, vFileName)
                End If

            Else
                vMSGErro = "Erro StMovNotaCpaEvento " & vMSGErro
                vConex.Close()
                Return False
            End If


        End If

        vConex.Close()
        Return True

    End Function

    ''' <summary>
    ''' Returns the value of the attribute named vNome on vIde, or "" when there is none. Names
    ''' compare under Option Compare Text, so case is ignored; a Nothing node raises before the
    ''' loop.
    ''' </summary>
    Public Function mFunRetAtribute(ByVal vIde As Xml.XmlNode, ByVal vNome As String) As String

        For i As Integer = 0 To vIde.Attributes.Count - 1
            If vIde.Attributes(i).Name = vNome Then
                mFunRetAtribute = vIde.Attributes(i).Value
                ' The first attribute with a matching name wins.
                Exit Function
            End If
        Next

        mFunRetAtribute = ""

    End Function

    ''' <summary>
    ''' Adds vValor to vPar and returns its name in the SQL text (@p0 for the first, @p1, ...), as
    ''' gFunExeSQL and gSubOpenDynaset bind the list: text of the file reaches the SQL as a value.
    ''' </summary>
    Private Function mFunPar(ByVal vPar As List(Of Object), ByVal vValor As String) As String
        ' Nothing becomes "", so a missing value binds as an empty string.
        vPar.Add(If(vValor, ""))
        ' The name comes from the list size after the add: the first call gives @p0, the second
        ' @p1.
        Return "@p" & (vPar.Count - 1)
    End Function

    ''' <summary>
    ''' Returns a CodCfo from SysNatOperacao that starts with vCodCFOP. It tries three searches in
    ''' order: same CST with FlaPadrao = 1, same CST, then any CST. If none matches, it inserts
    ''' vCodCFOP &amp; "01" named '(A DEFINIR)' and returns that, so "5102" with no rows gives
    ''' "510201". It uses its own connection and shows a message box on connection or insert
    ''' failure.
    ''' </summary>
    Function mFunProcuraCFOP(vCodCFOP As String, vCodCST As String) As String
        'Função utilizada para procurar o CFOP no cadastro de natureza de operação e caso não ache 
        'busca com um diferente
        Dim vRetorno As String
        Dim vErro As String = ""
        Dim vReaderTmp As SqlClient.SqlDataReader = Nothing
        Dim vQuery As String = ""
        Dim lPar As New List(Of Object)
        Dim vConex2 As New SqlClient.SqlConnection
        Try
            vConex2 = New SqlClient.SqlConnection(gConnectSys)
            vConex2.Open()
        Catch lExce As Exception
            MsgBox(lExce.Message)
            ' On connection failure control jumps to the label with vRetorno unassigned, so the
            ' function returns Nothing.
            GoTo TProcuraCFOP
        End Try

        vQuery = ""
        vQuery &= "SELECT "
        vQuery &= "   CodCfo "
        vQuery &= "FROM "
        vQuery &= "   SysNatOperacao "
        vQuery &= "WHERE "
        ' LIKE with a trailing % matches by prefix, so "5102" matches both "5102" and "510201".
        vQuery &= "   CodCfo like " & mFunPar(lPar, vCodCFOP & "%") & " AND "
        vQuery &= "   CST = " & mFunPar(lPar, vCodCST) & " AND "
        vQuery &= "   FlaPadrao = 1 "
        'Buscando CFOP (Cod. Fiscal Oper) com Flag Padrao
        If gSubOpenDynaset(vConex2, vQuery, vReaderTmp, lPar) Then
            ' Only the first row is read; without ORDER BY, the row chosen among several matches
            ' is up to the server.
            If vReaderTmp.Read Then
                vRetorno = gFunMostra(vReaderTmp, "CodCfo", "")
                vReaderTmp.Close()
            Else

                ' Each reader is closed before the next query on the same connection.
                vReaderTmp.Close()

                'Esta função busca o cod fiscal relacionando o CST
                vQuery = ""
                vQuery &= "SELECT "
                vQuery &= "   CodCfo "
                vQuery &= "FROM "
                vQuery &= "   SysNatOperacao "
                vQuery &= "WHERE "
                ' lPar is not cleared between searches. This query uses @p2 and @p3 while @p0 and
                ' @p1 stay bound, the third search uses @p4, and the insert uses @p5.
                vQuery &= "   CodCfo like " & mFunPar(lPar, vCodCFOP & "%") & " AND "
                vQuery &= "   CST = " & mFunPar(lPar, vCodCST) & " "
                If gSubOpenDynaset(vConex2, vQuery, vReaderTmp, lPar) Then
                    If vReaderTmp.Read Then
                        vRetorno = gFunMostra(vReaderTmp, "CodCfo", "")
                        vReaderTmp.Close()
                    Else

                        vReaderTmp.Close()

                        'Busca qualquer cod fiscal do CFOP ou cria um novo
                        vQuery = ""
                        vQuery &= "SELECT "
                        vQuery &= "   CodCfo "
                        vQuery &= "FROM "
                        vQuery &= "   SysNatOperacao "
                        vQuery &= "WHERE "
                        vQuery &= "   CodCfo like " & mFunPar(lPar, vCodCFOP & "%") & " "


                        If gSubOpenDynaset(vConex2, vQuery, vReaderTmp, lPar) Then
                            If vReaderTmp.Read Then
                                vRetorno = gFunMostra(vReaderTmp, "CodCfo", "")
                                vReaderTmp.Close()
                            Else

                                vReaderTmp.Close()

                                vQuery = "INSERT INTO SysNatOperacao (CodCfo, NomCfo) VALUES (" & mFunPar(lPar, vCodCFOP & "01") & ", '(A DEFINIR)' ) "
                                ' A failed insert shows a message box, but vCodCFOP & "01" is
                                ' still returned.
                                If Not gFunExeSQL(vConex2, vQuery, True, vErro, lPar) Then
                                    MsgBox("Erro na gravação")
                                End If
                                vRetorno = vCodCFOP & "01"
                            End If
                        End If
                    End If
                End If
            End If
        End If


TProcuraCFOP:
        'FIM PROCURA CFOP

        vConex2.Close()
        ' vRetorno is also Nothing when the first search cannot run.
        mFunProcuraCFOP = vRetorno
    End Function
End Module
