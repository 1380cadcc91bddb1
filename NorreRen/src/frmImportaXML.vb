' Scans a folder of XML files and sorts each one either into lstArquivos, as an importable row, or
' into lstArquivosInv, with a rejection reason; it then imports the rows the user checks.
' mSubImportaXML makes two passes over the folder. The first pass handles NF-e documents: each is
' validated against an XSD chosen by its version and matched against the company CNPJ and existing
' StMovNotaVda records. The second pass handles procEventoNFe event documents. Each importable row
' carries an action code in sub-item 8 and a record number in sub-item 9, which cmdImpBase_Click
' reads later. Option Compare Text makes the = string comparisons here case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Security.Cryptography.Xml

''' <summary>
''' mnPath must hold a folder before mSubImportaXML or cmdImpBase_Click runs; cmdCarregaXML_Click
''' sets it and then starts the scan.
''' </summary>
Public Class frmImportaXML

    ''' <summary>
    ''' ValidationEventHandler sets this when Validate reports any error or warning. mFunValidaXML
    ''' resets it to False before each validation and reads it afterwards.
    ''' </summary>
    Dim mbErrCen As Boolean
    ''' <summary>
    ''' Holds only the latest validation message, because each event overwrites it. mSubImportaXML
    ''' shows it as the reason when a file fails its schema.
    ''' </summary>
    Dim msErroStrCen As String
    ''' <summary>
    ''' Folder being scanned; file names returned by Dir are joined to it with a backslash. An empty
    ''' value means no folder was chosen, and cmdImpBase_Click refuses to run in that case.
    ''' </summary>
    Public mnPath As String = ""

    ''' <summary>
    ''' Rebuilds both lists from the XML files in mnPath. It opens the shared gDbSys connection for
    ''' its queries and closes it after both passes. The buttons stay disabled while scanning, so a
    ''' click cannot start another scan or an import over half-filled lists.
    ''' </summary>
    Public Sub mSubImportaXML()

        Dim vNomPath As String = My.Application.Info.DirectoryPath
        Dim vTxt As String = ""
        Dim vTotReg As Integer = 0
        Dim lViaSup As Boolean = False
        Dim vCNPJ As String
        Dim rsSql As SqlDataReader = Nothing
        Dim vTxtsql As String = ""

        lstArquivosInv.Items.Clear()
        lstArquivos.Items.Clear()

        Call gSubAbreDatabase()

        ' vamos pegar o cnpj da empresa !
        vTxtsql = ""

        ' The LEFT JOIN on SysEstado removes no SysEmpresa rows. Only the first row read supplies
        ' vCNPJ, which is later compared with each note's emitter CNPJ.
        vTxtsql += "SELECT "
        vTxtsql += "   SysEmpresa.DocCGC "
        vTxtsql += "FROM "
        vTxtsql += "   SysEmpresa "
        vTxtsql += "   LEFT JOIN SysEstado  "
        vTxtsql += "      ON SysEstado.UF = SysEmpresa.EndUFE "

        If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
            If rsSql.Read Then
                vCNPJ = gFunMostra(rsSql, "DocCGC", "")
            End If
            rsSql.Close()
        End If

        ' Dir with a pattern starts a new enumeration. Each Dir() with no argument at the end of
        ' the loop returns the next match, or "" when none remain. Code inside the loop must not
        ' call Dir with a pattern, or the enumeration would restart.
        vTxt = Dir(mnPath & "\*.xml", FileAttribute.Normal)

        If vTxt = "" Then
            MsgBox("Não foi encontrado arquivo NFe")
        Else

            'desabilita os botões para não ter interferencia da parte do usuario
            cmdImpBase.Enabled = False
            cmdCarregaXML.Enabled = False
            lstArquivos.Enabled = False
            chkCheckAll.Enabled = False

            ' First pass, for NF-e documents. Every file becomes one row in exactly one of the two
            ' lists. An exception while reading a file is caught, and its message becomes the
            ' rejection reason.
            Do While vTxt <> ""
                Dim Nivel As Integer = 0
                Dim docNode As XmlDocument = New XmlDocument()
                Dim xNode As XmlNode
                Dim cSerie As String = ""
                Dim cNF As String = ""
                Dim cEmi As String = ""
                Dim cCli As String = ""
                Dim nVlrProd As Double = 0
                Dim nVlrNota As Double = 0
                Dim cNFCod As String = ""
                Dim cIDNfe As String = ""
                Dim cVerNfe As String = ""
                Dim vTxtArqSch As String = ""
                Dim nTipoAmb As Integer = 0
                Dim nValida As Integer = 0
                Dim nTpImp As Integer = 0
                Dim vSeqReg As Integer

                Try

                    ' With no resolver, Load does not fetch external DTDs or entities that the
                    ' file refers to.
                    docNode.XmlResolver = Nothing
                    docNode.Load(mnPath & "\" & vTxt)

                    ' Only the first infNFe element is used. If there is none, Item(0) is Nothing
                    ' and mFunRetAtribute throws; the Catch below turns that into a rejected row.
                    xNode = docNode.GetElementsByTagName("infNFe").Item(0)

                    cIDNfe = mFunRetAtribute(xNode, "Id")
                    cVerNfe = mFunRetAtribute(xNode, "versao")

                    ' An infNFe without an Id attribute gets "" from mFunRetAtribute and is
                    ' rejected as not being an NF-e.
                    If cIDNfe <> "" Then

                        '2.00
                        If cVerNfe = "2.00" Then
                            ' Picks the procNFe schema for the declared version. Any other
                            ' version, including an empty one, falls back to the 4.00 schema.
                            ' Schema paths are relative to the application folder in vNomPath.
                            vTxtArqSch = "schemas\v2.00\procNFe_v2.00.xsd"
                        ElseIf cVerNfe = "3.10" Then
                            vTxtArqSch = "schemas\v3.10\procNFe_v3.10.xsd"
                        ElseIf cVerNfe = "4.00" Then
                            vTxtArqSch = "schemas\v4.00\procNFe_v4.00.xsd"
                        Else
                            vTxtArqSch = "schemas\v4.00\procNFe_v4.00.xsd"
                        End If

                        ' mFunValidaXML returns True when the file passed validation, so lcErros
                        ' True means valid and sets nValida to 2. A missing schema file or
                        ' unreadable XML throws out of it and lands in the Catch below.
                        Dim lcErros As Boolean = mFunValidaXML(mnPath & "\" & vTxt, vNomPath & "\" & vTxtArqSch)

                        If lcErros Then
                            nValida = 2
                        End If

                        ' Validation failed. The reason shown is the last schema message, or a
                        ' fixed authorization text when msErroStrCen is empty.
                        If nValida = 0 Then
                            Dim ListItem As ListViewItem = New ListViewItem()
                            Dim ListSubItem As ListViewItem.ListViewSubItem

                            ListItem.Text = vTxt

                            ListSubItem = New ListViewItem.ListViewSubItem
                            If msErroStrCen <> "" Then
                                ListSubItem.Text = "Erro Schema: " & msErroStrCen
                            Else
                                ListSubItem.Text = "Não é NFe com autorização"
                            End If

                            ListItem.SubItems.Add(ListSubItem)

                            lstArquivosInv.Items.Add(ListItem)

                        End If

                        If nValida <> 0 Then

                            ' Drops the first three characters of the Id so the rest can be
                            ' compared with StMovNotaVda.ChaveAcesso. For example, an Id of three
                            ' letters followed by 44 digits leaves the 44 digits.
                            cIDNfe = Mid(cIDNfe, 4)

                            xNode = docNode.GetElementsByTagName("emit").Item(0)

                            ' Only notes whose emit/CNPJ text equals the company CNPJ go further.
                            ' This is a plain string match, so any formatting difference such as
                            ' punctuation makes the values differ.
                            If vCNPJ = gFunRetText(xNode, "CNPJ") Then

                                'se tem o cnpj do emissor é porque é nosso

                                vTxtsql = ""

                                ' Looks for an existing sale with this access key, with quotes in
                                ' the key doubled. A hit sets nTpImp to 0 and keeps its SeqReg; no
                                ' hit sets 1, a new note to insert. If the query cannot be opened,
                                ' nTpImp is 0 and the note is treated as already present.
                                vTxtsql += "SELECT "
                                vTxtsql += "   SeqReg "
                                vTxtsql += "FROM "
                                vTxtsql += "   StMovNotaVda "
                                vTxtsql += "WHERE  "
                                vTxtsql += "   ChaveAcesso = '" & Replace(cIDNfe, "'", "''") & "' "

                                If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
                                    If rsSql.Read Then
                                        vSeqReg = CInt(gFunMostra(rsSql, "SeqReg", 0))
                                        nTpImp = 0
                                    Else
                                        nTpImp = 1
                                    End If
                                    rsSql.Close()
                                Else
                                    nTpImp = 0
                                End If

                                ' For a note already in the database, checks whether its stored
                                ' XML column is filled. The column and resulting code depend on
                                ' nValida: 1 tests ArqNFeGer and gives 2, while 2 tests ArqNFeAut
                                ' and gives 3. No row back means the file is missing there.
                                If nTpImp = 0 Then

                                    'fazer a query com a validação por tipo do codigo
                                    vTxtsql = ""
                                    vTxtsql += "SELECT "
                                    vTxtsql += "   StMovNotaVdaNFe.SeqReg "
                                    vTxtsql += "FROM "
                                    vTxtsql += "   StMovNotaVda "
                                    vTxtsql += "   LEFT JOIN StMovNotaVdaNFe "
                                    vTxtsql += "      ON StMovNotaVdaNFe.SeqReg = StMovNotaVda.SeqReg "
                                    vTxtsql += "WHERE  "
                                    vTxtsql += "   StMovNotaVda.ChaveAcesso = '" & Replace(cIDNfe, "'", "''") & "' AND "

                                    If nValida = 1 Then
                                        vTxtsql += "   StMovNotaVdaNFe.ArqNFeGer IS NOT NULL "
                                    Else
                                        vTxtsql += "   StMovNotaVdaNFe.ArqNFeAut IS NOT NULL "
                                    End If

                                    If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
                                        If Not rsSql.Read Then
                                            If nValida = 1 Then
                                                nTpImp = 2
                                            Else
                                                nTpImp = 3
                                            End If
                                        End If
                                        rsSql.Close()
                                    End If
                                End If

                                xNode = docNode.GetElementsByTagName("ide").Item(0)

                                ' tpAmb 1 marks a production note. Val returns 0 for a missing
                                ' value, which counts as non-production.
                                nTipoAmb = Val(gFunRetText(xNode, "tpAmb"))

                                ' Importable case. The row's sub-items are, in order: action text,
                                ' series, number, emission date, customer, product total, note
                                ' total, nTpImp and vSeqReg. cmdImpBase_Click reads Tag and
                                ' indexes 8 and 9, so this order must be kept.
                                If nTpImp <> 0 Then

                                    cSerie = gFunRetText(xNode, "serie")
                                    cNF = gFunRetText(xNode, "nNF")

                                    ' Versions 3.10 and 4.00 carry the emission date-time in
                                    ' dhEmi; other versions use dEmi.
                                    If cVerNfe = "3.10" Or cVerNfe = "4.00" Then
                                        cEmi = gFunRetText(xNode, "dhEmi")
                                    Else
                                        cEmi = gFunRetText(xNode, "dEmi")
                                    End If

                                    cNFCod = gFunRetText(xNode, "cNF")

                                    xNode = docNode.GetElementsByTagName("dest").Item(0)

                                    cCli = gFunRetText(xNode, "xNome")

                                    xNode = docNode.GetElementsByTagName("total").Item(0)

                                    ' Totals come from ICMSTot under the first total element. Val
                                    ' always parses a period as the decimal separator, so
                                    ' "1234.50" becomes 1234.5, which Format shows as 1,234.50
                                    ' using the current culture's separators.
                                    xNode = gFunRetXML(xNode, "ICMSTot")

                                    nVlrProd = Val(gFunRetText(xNode, "vProd"))
                                    nVlrNota = Val(gFunRetText(xNode, "vNF"))

                                    xNode = docNode.GetElementsByTagName("total").Item(0)

                                    Dim ListItem As ListViewItem = New ListViewItem()
                                    Dim ListSubItem As ListViewItem.ListViewSubItem

                                    ListItem.Text = vTxt
                                    ' Tag keeps the bare file name; the import joins it to mnPath.
                                    ListItem.Tag = vTxt

                                    ListSubItem = New ListViewItem.ListViewSubItem

                                    ' Code 1 shows a different text for test-environment notes, so
                                    ' the user can tell them apart before checking them.
                                    If nTpImp = 1 Then
                                        If nTipoAmb = 1 Then
                                            ListSubItem.Text = "Inclusão"
                                        Else
                                            ListSubItem.Text = "Inclusão (amb.teste)"
                                        End If
                                    ElseIf nTpImp = 2 Then
                                        ListSubItem.Text = "Grava Arq NFe"
                                    ElseIf nTpImp = 3 Then
                                        ListSubItem.Text = "Grava Arq Prot"
                                    End If
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = cSerie
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = cNF
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = cEmi
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = cCli
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = Format(nVlrProd, "#,##0.00")
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = Format(nVlrNota, "#,##0.00")
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ' The integer is converted to text implicitly;
                                    ' cmdImpBase_Click converts it back with Val.
                                    ListSubItem.Text = nTpImp
                                    ListItem.SubItems.Add(ListSubItem)

                                    ListSubItem = New ListViewItem.ListViewSubItem
                                    ListSubItem.Text = vSeqReg
                                    ListItem.SubItems.Add(ListSubItem)

                                    'o checkBox
                                    If nTipoAmb = 1 Then
                                        ' Production notes start checked. Test-environment notes
                                        ' are listed unchecked and are imported only if the user
                                        ' checks them.
                                        ListItem.Checked = True
                                    End If

                                    lstArquivos.Items.Add(ListItem)
                                Else
                                    ' nTpImp is 0: the note and its file already exist, or a
                                    ' lookup could not be opened. Test notes get a different
                                    ' reason text from production notes.
                                    If nTipoAmb <> 1 Then
                                        Dim ListItem As ListViewItem = New ListViewItem()

                                        Dim ListSubItem As ListViewItem.ListViewSubItem

                                        ListItem.Text = vTxt

                                        ListSubItem = New ListViewItem.ListViewSubItem
                                        ListSubItem.Text = "NFe não foi emitido em produção"
                                        ListItem.SubItems.Add(ListSubItem)

                                        lstArquivosInv.Items.Add(ListItem)
                                    Else
                                        Dim ListItem As ListViewItem = New ListViewItem()

                                        Dim ListSubItem As ListViewItem.ListViewSubItem

                                        ListItem.Text = vTxt

                                        ListSubItem = New ListViewItem.ListViewSubItem
                                        ListSubItem.Text = "Ja existe na Base de dados"
                                        ListItem.SubItems.Add(ListSubItem)

                                        lstArquivosInv.Items.Add(ListItem)
                                    End If
                                End If

                            Else

                                ' The emitter CNPJ differs from the company CNPJ, so the note is
                                ' rejected.
                                Dim ListItem As ListViewItem = New ListViewItem()
                                Dim ListSubItem As ListViewItem.ListViewSubItem

                                ListItem.Text = vTxt

                                ListSubItem = New ListViewItem.ListViewSubItem
                                ListSubItem.Text = "CNPJ Divergente do CNPJ do Emissor"
                                ListItem.SubItems.Add(ListSubItem)

                                lstArquivosInv.Items.Add(ListItem)
                            End If

                        End If

                    Else

                        Dim ListItem As ListViewItem = New ListViewItem()
                        Dim ListSubItem As ListViewItem.ListViewSubItem

                        ListItem.Text = vTxt

                        ListSubItem = New ListViewItem.ListViewSubItem
                        ListSubItem.Text = "Não é uma NFe"
                        ListItem.SubItems.Add(ListSubItem)

                        lstArquivosInv.Items.Add(ListItem)

                    End If

                Catch ex As Exception

                    Dim ListItem As ListViewItem = New ListViewItem()
                    Dim ListSubItem As ListViewItem.ListViewSubItem

                    ListItem.Text = vTxt

                    ListSubItem = New ListViewItem.ListViewSubItem
                    ' Err.Description holds the message of the exception just caught.
                    ListSubItem.Text = Err.Description
                    ListItem.SubItems.Add(ListSubItem)

                    lstArquivosInv.Items.Add(ListItem)

                End Try

                docNode = Nothing

                ' Lets the form repaint and process messages between files. The controls disabled
                ' above keep clicks from acting on the lists meanwhile.
                Application.DoEvents()

                vTxt = Dir()

            Loop

            'eventos

            '--------------------------
            '--- Eventos da NFe

            vTxt = Dir(mnPath & "\*.xml", FileAttribute.Normal)

            ' Second pass over the same folder, for event documents. Every file is read again,
            ' including the NF-e files from the first pass. Files that throw are silently skipped
            ' by the empty Catch, and files with no chNFe add no row.
            Do While vTxt <> ""

                Dim docNode As XmlDocument = New XmlDocument()
                Dim xNode As XmlNode
                Dim cIDNfe As String = ""
                Dim cNumDoc As String = ""
                Dim cEmi As String = ""
                Dim nTipEve As Integer = 0
                Dim nFlaOk As Integer = 0
                Dim nTipoAmb As Integer = 0

                Try

                    docNode.XmlResolver = Nothing
                    docNode.Load(mnPath & "\" & vTxt)

                    xNode = docNode.GetElementsByTagName("procEventoNFe").Item(0)

                    xNode = gFunRetXML(xNode, "evento")

                    xNode = gFunRetXML(xNode, "infEvento")

                    cIDNfe = gFunRetText(xNode, "chNFe")
                    Dim vSeqEvento As Integer = Val(gFunRetText(xNode, "nSeqEvento"))

                    If cIDNfe <> "" Then

                        vTxtsql = ""

                        ' Checks whether this event sequence number is already recorded for a sale
                        ' with this access key. A hit gives nFlaOk 0, already imported. No hit, or
                        ' a query that cannot be opened, gives 9.
                        vTxtsql += "SELECT "
                        vTxtsql += "   A.SeqReg "
                        vTxtsql += "FROM "
                        vTxtsql += "   StMovNotaVda A "
                        vTxtsql += "   LEFT JOIN StMovNotaVdaEvento B ON B.SeqRegNFe = A.SeqReg "
                        vTxtsql += "WHERE  "
                        vTxtsql += "   A.ChaveAcesso = '" & Replace(cIDNfe, "'", "''") & "' AND "
                        ' Trim turns the integer into text. Val gave 0 if nSeqEvento was missing.
                        vTxtsql += "   B.nSeqEvento = " & Trim(vSeqEvento) & " "

                        If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
                            If rsSql.Read Then
                                nFlaOk = 0 'ja existe o registro
                            Else
                                nFlaOk = 9 'não existe a nota!
                            End If
                            rsSql.Close()
                        Else
                            nFlaOk = 9
                        End If

                        nTipoAmb = Val(gFunRetText(xNode, "tpAmb"))

                        If nFlaOk = 9 Then

                            ' New event row, laid out in the same columns as NF-e rows. The label
                            ' is fixed, the access key goes in sub-item 5 (the customer column),
                            ' code 9 in sub-item 8, and sub-item 9 is empty.
                            Dim ListItem As ListViewItem = New ListViewItem()
                            Dim ListSubItem As ListViewItem.ListViewSubItem

                            ListItem.Text = vTxt
                            ListItem.Tag = vTxt

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = "Carta de Correção Eletrônica"
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = ""
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = ""
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = ""
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = cIDNfe
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = ""
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = ""
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = nFlaOk
                            ListItem.SubItems.Add(ListSubItem)

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = ""
                            ListItem.SubItems.Add(ListSubItem)

                            'o checkBox
                            If nTipoAmb = 1 Then
                                ' As with notes, only production events start checked.
                                ListItem.Checked = True
                            End If

                            lstArquivos.Items.Add(ListItem)

                        Else

                            Dim ListItem As ListViewItem = New ListViewItem()
                            Dim ListSubItem As ListViewItem.ListViewSubItem

                            ListItem.Text = vTxt

                            ListSubItem = New ListViewItem.ListViewSubItem
                            ListSubItem.Text = "Ja existe na Base de dados"
                            ListItem.SubItems.Add(ListSubItem)

                            lstArquivosInv.Items.Add(ListItem)

                        End If

                    End If

                Catch ex As Exception

                End Try

                Application.DoEvents()

                vTxt = Dir()

            Loop

            ' Re-enables the controls once both passes have finished.
            cmdImpBase.Enabled = True
            cmdCarregaXML.Enabled = True
            lstArquivos.Enabled = True
            chkCheckAll.Enabled = True

            ' Closes the shared connection used by the scan; cmdImpBase_Click opens it again for
            ' the import.
            gDbSys.Close()

            If lstArquivos.Items.Count > 0 Then
                MsgBox("Selecione as NFe's para efetuar a importação")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Uses the file dialog to pick a folder. The chosen file only supplies its directory through
    ''' gFunGetPathName, and every XML in that folder is then scanned. Cancelling leaves mnPath and
    ''' both lists unchanged.
    ''' </summary>
    Private Sub cmdCarregaXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCarregaXML.Click

        OpenFileDialog1.Title = "Selecione o diretório onde se encontra a NFe"
        OpenFileDialog1.Filter = "Arquivo NFe|*.xml"
        OpenFileDialog1.FileName = "*.xml"

        ' The dialog starts in this fixed folder only when it exists; otherwise it uses its own
        ' default.
        If System.IO.Directory.Exists("C:\DPEC\Autorizados") Then
            OpenFileDialog1.InitialDirectory = "C:\DPEC\Autorizados"
        End If

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            mnPath = gFunGetPathName(OpenFileDialog1.FileName)
        Else
            MsgBox("Operação cancelada")
            Exit Sub
        End If

        mSubImportaXML()

    End Sub

    ''' <summary>
    ''' Scans the node's attributes one by one by name; under Option Compare Text the match ignores
    ''' case. Returns "" when no attribute matches, and throws when vIde is Nothing.
    ''' </summary>
    Public Function mFunRetAtribute(ByVal vIde As XmlNode, ByVal vNome As String) As String

        Dim nInd As Integer = 0

        For nInd = 0 To vIde.Attributes.Count - 1

            If vIde.Attributes(nInd).Name = vNome Then
                Return vIde.Attributes(nInd).Value
            End If

        Next

        Return ""

    End Function

    ''' <summary>
    ''' Checks the XML signature of Doc with the given RSA key. The document must hold exactly one
    ''' Signature element anywhere; none, or two or more, raises CryptographicException. Otherwise
    ''' it returns CheckSignature's result, so a signature that does not verify gives False rather
    ''' than an exception.
    ''' </summary>
    Public Function VerifyXml(ByVal Doc As XmlDocument, ByVal Key As RSA) As Boolean

        If Doc Is Nothing Then
            Throw New ArgumentException("Doc")
        End If
        If Key Is Nothing Then
            Throw New ArgumentException("Key")
        End If

        ' Create a new SignedXml object and pass it
        ' the XML document class.
        Dim signedXml As New SignedXml(Doc)

        ' Find the "Signature" node and create a new
        ' XmlNodeList object.
        Dim nodeList As XmlNodeList = Doc.GetElementsByTagName("Signature")

        ' Throw an exception if no signature was found.
        If nodeList.Count <= 0 Then
            Throw New CryptographicException _
                ("Verification failed: No Signature was found in the document.")
        End If

        ' This example only supports one signature for
        ' the entire XML document.  Throw an exception 
        ' if more than one signature was found.
        If nodeList.Count >= 2 Then
            Throw New CryptographicException _
                ("Verification failed: More that one signature was found for the document.")
        End If

        ' Load the first <signature> node.  
        signedXml.LoadXml(CType(nodeList(0), XmlElement))

        ' Check the signature and return the result.
        Return signedXml.CheckSignature(Key)

    End Function

    ''' <summary>
    ''' Returns the first certificate in the current user's "My" store whose Subject equals
    ''' CertificateSubject, compared without regard to case. VB treats Nothing and "" as equal
    ''' strings, so an empty subject also throws ArgumentNullException.
    ''' </summary>
    Public Function GetCertificateBySubject( _
    ByVal CertificateSubject As String) As X509Certificate2

        If Nothing = CertificateSubject Then
            Throw New ArgumentNullException("CertificateSubject")
        End If

        ' Load the certificate from the certificate store.
        Dim Cert As X509Certificate2 = Nothing

        ' Load the certificate store.
        Dim store As New X509Store("My", StoreLocation.CurrentUser)
        Try
            ' OpenExistingOnly makes Open fail if the store does not exist, instead of creating
            ' it.
            store.Open(OpenFlags.OpenExistingOnly)

            ' Get the certs from the store.
            Dim CertCol As X509Certificate2Collection = store.Certificates

            ' Find the certificate that matches the subject.
            Dim CertEnum As X509Certificate2Enumerator = CertCol.GetEnumerator
            Dim TempCert As X509Certificate2 = Nothing

            While CertEnum.MoveNext
                TempCert = CertEnum.Current
                If TempCert.Subject = CertificateSubject Then
                    Cert = TempCert
                    Exit While
                End If
            End While

            ' No match throws, and the Finally still closes the store, so a caller never receives
            ' Nothing.
            If Cert Is Nothing Then
                Throw New CryptographicException( _
                    "The certificate could not be found.")
            End If


        Finally
            store.Close()
        End Try
        ' Return the certificate.
        Return Cert


    End Function

    ''' <summary>
    ''' Validates the file against the NF-e namespace schema in vNomArqXSD. It returns True only
    ''' when Validate finishes with no exception and no error or warning event. Load and Schemas.Add
    ''' run before On Error Resume Next, so an unreadable file or schema throws to the caller. On
    ''' failure, msErroStrCen holds the reason.
    ''' </summary>
    Public Function mFunValidaXML(ByVal vNomArqXML As String, ByVal vNomArqXSD As String) As Boolean
        Dim doc As XmlDocument = New XmlDocument
        Dim eventHandler As Schema.ValidationEventHandler

        doc.XmlResolver = Nothing
        doc.Load(vNomArqXML)

        doc.Schemas.Add("http://www.portalfiscal.inf.br/nfe", vNomArqXSD)

        eventHandler = AddressOf ValidationEventHandler

        ' Both values are reset before validating, because the handler only ever sets them.
        mbErrCen = False
        msErroStrCen = ""

        ' From here on, an exception from Validate does not propagate; it stays in Err and is
        ' checked right after.
        On Error Resume Next

        doc.Validate(eventHandler)

        If Err.Number <> 0 Then
            msErroStrCen = Err.Description
            Return False
        Else
            If mbErrCen Then
                ' Cuts the message so it starts at the colon after the namespace prefix, which
                ' also drops the "Error: " or "Warning: " label. The cut begins at the match
                ' position plus the prefix length minus one, which is the colon. For example, a
                ' message ending in '<namespace>:vNF' is invalid keeps ":vNF' is invalid".
                If InStr(msErroStrCen, "http://www.portalfiscal.inf.br/nfe:", vbTextCompare) > 0 Then
                    msErroStrCen = Mid(msErroStrCen, InStr(msErroStrCen, "http://www.portalfiscal.inf.br/nfe:", vbTextCompare) + Len("http://www.portalfiscal.inf.br/nfe:") - 1)
                End If
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Validate calls this once per problem found. Both severities set the flag, so a warning alone
    ''' fails the file, and each call overwrites the previous message.
    ''' </summary>
    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal e As Schema.ValidationEventArgs)

        Select Case e.Severity
            Case Schema.XmlSeverityType.Error
                mbErrCen = True
                msErroStrCen = "Error: " & e.Message
            Case Schema.XmlSeverityType.Warning
                mbErrCen = True
                msErroStrCen = "Warning: " & e.Message
        End Select

    End Sub

    ''' <summary>
    ''' Copies the box's state to every importable row, replacing any checks the user set one by
    ''' one.
    ''' </summary>
    Private Sub chkCheckAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckAll.CheckedChanged

        Dim Cont As Integer

        If chkCheckAll.Checked = True Then
            For Cont = 0 To lstArquivos.Items.Count - 1
                lstArquivos.Items(Cont).Checked = True
            Next
        Else
            For Cont = 0 To lstArquivos.Items.Count - 1
                lstArquivos.Items(Cont).Checked = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Imports the checked rows according to the code in sub-item 8. Code 1 inserts the note
    ''' through mSubImportaNFeVenda. Code 3 calls mSubGravaXMLAut with the SeqReg from sub-item 9
    ''' and the file path. Any other code, including 9 for events, leaves the row untouched.
    ''' </summary>
    Private Sub cmdImpBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpBase.Click

        Dim vCont As Integer
        Dim vFlagSel As Boolean = False
        Dim vNomArq As String
        Dim vFlagP As Integer
        Dim vFlagIME As Integer

        If lstArquivos.Items.Count = 0 Then
            MsgBox("Não foi carregado os itens")
            Exit Sub
        End If

        ' At least one checked row is required before the database is opened.
        For vCont = 0 To lstArquivos.Items.Count - 1
            If lstArquivos.Items(vCont).Checked = True Then
                vFlagSel = True
            End If
        Next

        If vFlagSel = False Then
            MsgBox("Não foi selecionado nenhum registro para importar")
            Exit Sub
        End If

        If mnPath = "" Then
            MsgBox("Não foi selecionado o diretorio de importação")
            Exit Sub
        End If

        'grava com check!
        Call gSubAbreDatabase()

        For vCont = 0 To lstArquivos.Items.Count - 1

            If lstArquivos.Items(vCont).Checked = True Then

                vNomArq = lstArquivos.Items(vCont).Tag
                ' The codes were stored as text during the scan. Val turns a missing or
                ' non-numeric value into 0, which matches no branch.
                vFlagP = Val(lstArquivos.Items(vCont).SubItems(8).Text)
                vFlagIME = Val(lstArquivos.Items(vCont).SubItems(9).Text)

                If vFlagP = 1 Then
                    lstArquivos.Items(vCont).SubItems(1).Text = "Incluindo"

                    Dim nMsgRet As String = ""

                    Dim lcRetorno As Boolean = mSubImportaNFeVenda(mnPath & "\" & vNomArq, nMsgRet)

                    If lcRetorno Then
                        lstArquivos.Items(vCont).SubItems(1).Text = "Incluido (OK)"
                        lstArquivos.Items(vCont).Checked = False
                        lstArquivos.Items(vCont).Selected = True
                        ' Code 99 matches no branch, so running the import again skips this row
                        ' even if it is checked again.
                        lstArquivos.Items(vCont).SubItems(8).Text = "99"
                        Application.DoEvents()
                    Else
                        lstArquivos.Items(vCont).SubItems(1).Text = nMsgRet
                    End If

                ElseIf vFlagP = 3 Then

                    ' No result is read from mSubGravaXMLAut; the row is marked done as soon as
                    ' the call returns.
                    Call mSubGravaXMLAut(vFlagIME, mnPath & "\" & vNomArq)

                    lstArquivos.Items(vCont).SubItems(1).Text = "Incluido (OK)"
                    lstArquivos.Items(vCont).Checked = False
                    lstArquivos.Items(vCont).Selected = True
                    lstArquivos.Items(vCont).SubItems(8).Text = "99"
                    Application.DoEvents()

                ElseIf vFlagP = 9 Then
                    Dim vTotItens As String = ""

                End If

            End If

        Next

        ' gDbSys ends as Nothing, so the next scan or import must open it again through
        ' gSubAbreDatabase.
        gDbSys.Dispose()
        gDbSys.Close()
        gDbSys = Nothing

        ' Shown once the loop ends, whatever each row's outcome; each row's status column keeps
        ' its own result.
        MsgBox("Importação efetuada com sucesso")

    End Sub

    ''' <summary>
    ''' Returns a CodCfo beginning with vCodCFOP, relaxing the filter step by step. It tries prefix
    ''' plus CST plus FlaPadrao = 1, then prefix plus CST, then prefix alone. If nothing matches, it
    ''' inserts vCodCFOP followed by 01 with a placeholder name and returns that code, so 5102
    ''' becomes 510201. If a query cannot be opened, no value is assigned and Nothing is returned.
    ''' </summary>
    Public Function mFunProcuraCFOP(vCodCFOP As String, vCodCST As String) As String

        Dim rsSql As SqlDataReader = Nothing
        Dim vTxtsql As String = ""

        vTxtsql = ""
        vTxtsql += "SELECT "
        vTxtsql += "   CodCfo "
        vTxtsql += "FROM "
        vTxtsql += "   SysNatOperacao "
        vTxtsql += "WHERE "
        ' LIKE with a trailing % matches any code that starts with the given digits.
        vTxtsql += "   CodCfo like '" & Replace(vCodCFOP, "'", "''") & "%' AND "
        vTxtsql += "   CST = '" & Replace(vCodCST, "'", "''") & "' AND "
        vTxtsql += "   FlaPadrao = 1 "

        If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
            If rsSql.Read Then
                mFunProcuraCFOP = gFunMostra(rsSql, "CodCfo", "")
                rsSql.Close()
            Else
                'não achou esta procurando com CFOP e pula o padrão
                rsSql.Close()
                vTxtsql = ""
                vTxtsql += "SELECT "
                vTxtsql += "   CodCfo "
                vTxtsql += "FROM "
                vTxtsql += "   SysNatOperacao "
                vTxtsql += "WHERE "
                vTxtsql += "   CodCfo like '" & Replace(vCodCFOP, "'", "''") & "%' AND "
                vTxtsql += "   CST = '" & Replace(vCodCST, "'", "''") & "' "
                If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
                    If rsSql.Read Then
                        mFunProcuraCFOP = gFunMostra(rsSql, "CodCfo", "")
                        rsSql.Close()
                    Else
                        'não achou esta procurando com CFOP e pula o padrão
                        rsSql.Close()
                        vTxtsql = ""
                        vTxtsql += "SELECT "
                        vTxtsql += "   CodCfo "
                        vTxtsql += "FROM "
                        vTxtsql += "   SysNatOperacao "
                        vTxtsql += "WHERE "
                        vTxtsql += "   CodCfo like '" & Replace(vCodCFOP, "'", "''") & "%' "
                        If gSubOpenDynaset(gDbSys, vTxtsql, rsSql) Then
                            If rsSql.Read Then
                                mFunProcuraCFOP = gFunMostra(rsSql, "CodCfo", "")
                                rsSql.Close()
                            Else
                                'vamos incluir o CFOP
                                rsSql.Close()
                                vTxtsql = "INSERT INTO SysNatOperacao (CodCfo, NomCfo) " &
                                          "VALUES ('" & Replace(vCodCFOP, "'", "''") & "01', " & "'(A DEFINIR)' ) "
                                ' A failed insert is logged and reported, but the new code is
                                ' still returned below.
                                If Not gSubExecutaSQL(gDbSys, vTxtsql, True) Then
                                    Call mSubGravaLog("Importa XML (SysNatOperacao)" & gErroSQL)
                                    MsgBox("Erro na gravação")
                                End If
                                mFunProcuraCFOP = vCodCFOP & "01"
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Closes the form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
