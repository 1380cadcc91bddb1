' Turns one sales order into a SAT-CF-e sale: it reads the order, customer, company and items from
' the database, writes the sale as an XML file, passes it to the SAT through request and response
' files, stores the result on the order, and then prints the coupon. Control runs in one pass:
' registry settings and connection globals come first, then an item count, then the order header,
' which sets the module-level flags mnFlaSN and mnFlaCreSN used later when taxes are written. When
' the order already carries a CodCupFis, building and sending are skipped and only printing runs.
' Progress is recorded in SAT_Status on the order: 3 once the request is issued, 4 on rejection,
' and 5, together with the returned key and signature, on success. Option Compare Text makes every
' string comparison below case-insensitive, including the "ESYNC" check on the response.
Option Compare Text

Imports System.Math
Imports System.Text

Partial Public Class modEnvia

   'VERSAO DESENVOLVIDA EM 01/09/2015
   'PARA USO COM O APLICATIVO SAT-CF-e Versão 00.00.02

   Public Function gFunTransmiteSAT( _
      ByVal vServer As String, _
      ByVal vDataBase As String, _
      ByVal vLogin As String, _
      ByVal vSenha As String, _
      ByVal vSeqRegPed As Integer, _
      ByRef vMsgErro As String, _
      Optional ByVal vSeqEmp As Integer = 1 _
   ) As Boolean
      Dim mDocIES, mDocCGC, mMsg As String
      Dim mAliPIS, mAliCOFINS As Decimal
      Dim mstrSQL As String
      Dim K As Integer
      Dim mDadAdiIcmsSN As String
      Dim mConnectSys As SqlClient.SqlConnection

      ' lPathTMP is the root folder for every file this function touches: Temporario for the
      ' generated sale XML, REQ for the request, RESP for the response, and Autorizados for the
      ' returned authorized XML.
      Dim lPathTMP As String = gFunPegaRegistro_SAT("Path", "C:\BravaTor", 1)
      ' The model number picks the identification values written in ide and emit. Models 0, 2 and
      ' 4 get fixed values in some tags, and any other number uses the company's own documents
      ' read from SysEmpresa.
      Dim mModeloSAT As Integer = gFunPegaRegistro_SAT("Modelo_SAT", 0, 1)
      ' The signAC read here goes into the XML only when the model is neither 2 nor 4. Those two
      ' models write a fixed text instead.
      Dim mCodAtvSAT As String = gFunPegaRegistro_SAT("SignAC", "SIGN_AC_PLACEHOLDER", 1)

      ' Only Autorizados and Temporario are created on demand. REQ and RESP are used later without
      ' being created, so they must already exist under lPathTMP.
      If Not System.IO.Directory.Exists(lPathTMP & "\Autorizados") Then
         My.Computer.FileSystem.CreateDirectory(lPathTMP & "\Autorizados")
      End If

      If Not System.IO.Directory.Exists(lPathTMP & "\Temporario") Then
         My.Computer.FileSystem.CreateDirectory(lPathTMP & "\Temporario")
      End If

      Dim mCodSessaoTMP As String = ""
      Dim mDbDynaset As SqlClient.SqlDataReader = Nothing
      Dim mTMP As String
      Dim mFlaPedImportado As Boolean = False
      ' lsCodCupFis never changes in this function, so numeroCaixa is always written from "001".
      Dim lsCodCupFis As String = "001"
      Dim mCPFCNPJ As String = ""
      Dim mNomeCli As String = ""
      ' mFlaPrdImp decides the main branch. When it is True, the whole XML and SAT exchange is
      ' skipped and only printing runs.
      Dim mFlaPrdImp As Boolean = False

      ' The shared connection globals are filled from the arguments before gSubAbreDatabase is
      ' called, and the parameter reads come after the open. Moving either group above the
      ' assignments would run them with the values left by an earlier call.
      gnSeqEmp = vSeqEmp
      gsUserId = vLogin
      gServerName = vServer
      gsSenhaUsuario = vSenha
      gDtabaseName = vDataBase
      gSubAbreDatabase()
      ' mCodMatInt decides whether cProd carries the item's CodMat (parameter "0") or the
      ' product's CodInt (any other value).
      Dim mCodMatInt As String = gFunPegaParametro("gParCodMatInt", "0")
      ' The IBPT key is added after "Fonte: IBPT" in the additional-information text, and only
      ' when an approximate tax total is above zero.
      Dim mIBPT_CODE As String = gFunPegaParametro("gParIBPT_chave", "")

      ' Counts the order's items with the same filter the item loop uses later: a non-empty fiscal
      ' class and a quantity above zero. A count of 0 means the XML would have no det entries. Val
      ' followed by Trim turns the order number into plain digits before it is placed in the SQL.
      mstrSQL = ""
      mstrSQL = mstrSQL & "SELECT "
      mstrSQL = mstrSQL & "   COUNT(*) AS Qtde "
      mstrSQL = mstrSQL & "FROM "
      mstrSQL = mstrSQL & "   StMovPedVenda PED "
      mstrSQL = mstrSQL & "   LEFT JOIN StMovItemPed ITE "
      mstrSQL = mstrSQL & "      ON ITE.TipMov = 'VEND' AND "
      mstrSQL = mstrSQL & "         ITE.SeqEmp = PED.SeqEmp AND "
      mstrSQL = mstrSQL & "         ITE.CodLoj = PED.CodLoj AND "
      mstrSQL = mstrSQL & "         ITE.CodMov = PED.CodMov "
      mstrSQL = mstrSQL & "   LEFT JOIN StCadPro PRO "
      mstrSQL = mstrSQL & "      ON PRO.CODPRD = ITE.CODMAT "
      mstrSQL = mstrSQL & "   LEFT JOIN SysClasFiscal CLA "
      mstrSQL = mstrSQL & "      ON CLA.CodClas = PRO.ClasFis "
      mstrSQL = mstrSQL & "WHERE "
      mstrSQL = mstrSQL & "   COALESCE(PRO.ClasFis,'') <> '' AND "
      mstrSQL = mstrSQL & "   ITE.QTDE > 0 AND "
      mstrSQL = mstrSQL & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " "

      ' When the count comes back 0, the function stops with False and a message. When the query
      ' does not open or returns no row, it goes on to the header step.
      If gSubOpenDynaset(gDbSys, mstrSQL, mDbDynaset) Then
         If mDbDynaset.Read Then
            'VERIFICA SE HA ITEMS PARA PROCESSAR.
            If gFunMostra(mDbDynaset, "Qtde", 0) = 0 Then
               gFunTransmiteSAT = False
               vMsgErro = "Não há itens para emitir Cupom Fiscal"
               mDbDynaset.Close()
               Exit Function
            End If
            mFlaPedImportado = True
            mDbDynaset.Close()
         End If
         mDbDynaset.Close()
      End If

      ' LEFT JOINs keep the order row even when the customer or company row is missing. In that
      ' case gFunMostra supplies the defaults given here, such as "" for the documents and 0 for
      ' the rates.
      mstrSQL = ""
      mstrSQL = mstrSQL & "SELECT "
      mstrSQL = mstrSQL & "   A.CodCupFis, "
      mstrSQL = mstrSQL & "   A.FlaCPFNFe, "
      mstrSQL = mstrSQL & "   C.CodCgcCpf, "
      mstrSQL = mstrSQL & "   C.NomCli, "
      mstrSQL = mstrSQL & "   E.DocIES, "
      mstrSQL = mstrSQL & "   E.DocCGC, "
      mstrSQL = mstrSQL & "   E.AliPIS, "
      mstrSQL = mstrSQL & "   E.AliCOFINS, "
      mstrSQL = mstrSQL & "   E.DadAdiCFe, "
      mstrSQL = mstrSQL & "   E.CodCRT, "
      mstrSQL = mstrSQL & "   E.FlaCreSN "
      mstrSQL = mstrSQL & "FROM "
      mstrSQL = mstrSQL & "   StMovPedVenda A "
      mstrSQL = mstrSQL & "   LEFT JOIN StCliente C ON C.CodCli = A.COD_CLI "
      mstrSQL = mstrSQL & "   LEFT JOIN SysEmpresa E ON E.SeqReg = A.SeqEmp "
      mstrSQL = mstrSQL & "WHERE "
      mstrSQL = mstrSQL & "   A.SeqReg = " & Trim(Val(vSeqRegPed)) & " "

      If gSubOpenDynaset(gDbSys, mstrSQL, mDbDynaset) Then
         If mDbDynaset.Read Then
            mNomeCli = gFunMostra(mDbDynaset, "NomCli", "")
            mCPFCNPJ = gFunMostra(mDbDynaset, "CodCgcCpf", "")
            ' A non-empty CodCupFis marks an order that was already sent. The success path at the
            ' end writes the returned coupon number into that column, so a second call on the same
            ' order only reprints.
            If gFunMostra(mDbDynaset, "CodCupFis", "") <> "" Then mFlaPrdImp = True
            mDocIES = gFunMostra(mDbDynaset, "DocIES", "")
            mDocCGC = gFunMostra(mDbDynaset, "DocCGC", "")
            mAliPIS = gFunMostra(mDbDynaset, "AliPIS", 0)
            mAliCOFINS = gFunMostra(mDbDynaset, "AliCOFINS", 0)
            mDadAdiIcmsSN = gFunMostra(mDbDynaset, "DadAdiCFe", "")
            ' CodCRT 3 clears both Simples Nacional flags. Any other value, including the default
            ' 0 when the column is empty, sets mnFlaSN, and mnFlaCreSN then follows whether
            ' FlaCreSN equals 1. mnFlaSN later controls the cRegTribISSQN tag and the PIS and
            ' COFINS branches.
            If gFunMostra(mDbDynaset, "CodCRT", 0) = 3 Then
               mnFlaSN = False
               mnFlaCreSN = False
            Else
               mnFlaSN = True
               mnFlaCreSN = IIf(gFunMostra(mDbDynaset, "FlaCreSN", 0) = 1, True, False)
            End If
         End If
         mDbDynaset.Close()
      End If

      mMsg = System.Environment.NewLine

      ' Everything up to the matching End If builds the XML, exchanges files with the SAT and
      ' records the result. An order that already has a coupon number goes straight to printing.
      If Not mFlaPrdImp Then
         'INICIO DA ROTINA PARA PROCESSAR CUPOM FISCAL NO SAT-CF-e.
         'LOGICA DA ROTINA
         '1) VERIFICA SE O SAT ESTA OK "FAZ"
         '2) PREPARA ITENS DO CUPOM FISCAL E GERA XML
         '3) ENVIA XML PARA SAT "FAZ"
         '4) RETORNO.
         mConnectSys = New SqlClient.SqlConnection
         ' A second connection is opened because the item reader stays open on gDbSys while each
         ' item runs its own CFOP query. The per-item lookups therefore go through mConnectSys.
         Try
            mConnectSys = New SqlClient.SqlConnection(gConnectSys)
            mConnectSys.Open()
         Catch Exc As Exception
            ' This exit leaves the return value unassigned, so the function returns False (the
            ' Boolean default) with the connection error text in vMsgErro.
            vMsgErro = Exc.Message
            Exit Function
         End Try

         Dim objSettings As Xml.XmlWriterSettings = New Xml.XmlWriterSettings()

         'Indica a codificação e a identação do XML gerado.
         objSettings.Encoding = System.Text.Encoding.UTF8
         objSettings.Indent = True
         '-----------------------------------------------
         'Indica que o caracter  sera duas espacos para
         'cada tabulação.
         objSettings.IndentChars = "  "
         '-----------------------------------------------
         'Indica a Declaracao do XML, que podera ser SIM(TRUE)
         'ou NAO(FALSE).
         objSettings.OmitXmlDeclaration = True

         'Carrega o nome do arquivo XML.
         Dim mNomeArq As String = Trim(Format(vSeqRegPed, "000000")) & "-cfe.xml"

         'Inicia o processo de geração do arquivo XML.
         Dim objWriterXML As New Xml.XmlTextWriter(lPathTMP & "\Temporario\" & mNomeArq, Encoding.UTF8)

         'Início do arquivo XML
         'Elemento TAG principal
         objWriterXML.WriteStartElement("CFe")

         'Início dos dados da nota fiscal
         'Elemento TAG principal
         objWriterXML.WriteStartElement("infCFe")
         ' The data-entry layout version is written as a fixed attribute on infCFe.
         objWriterXML.WriteAttributeString("versaoDadosEnt", "0.07")

         '-----------------------------------------------------------
         'INICIO NOTA FISCAL ELETRONICA
         '-----------------------------------------------------------
         'Elemento TAG que abre as informaçoes de identificação da nota fiscal.
         objWriterXML.WriteStartElement("ide")

         ' Models 2 and 4 write fixed CNPJ values in ide. Every other model, including 0, writes
         ' gsCNPJ_Soft.
         If mModeloSAT = 2 Then
            objWriterXML.WriteStartElement("CNPJ")
            objWriterXML.WriteString("16716114000172")
            objWriterXML.WriteEndElement()
         ElseIf mModeloSAT = 4 Then
            objWriterXML.WriteStartElement("CNPJ")
            objWriterXML.WriteString("10615281000140")
            objWriterXML.WriteEndElement()
         Else
            objWriterXML.WriteStartElement("CNPJ")
            objWriterXML.WriteString(gsCNPJ_Soft)
            objWriterXML.WriteEndElement()
         End If
         objWriterXML.WriteStartElement("signAC")

         ' Models 2 and 4 write the same fixed signAC text. Every other model writes the registry
         ' value read at the top.
         If mModeloSAT = 2 Then
            objWriterXML.WriteString("SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT")
         ElseIf mModeloSAT = 4 Then
            objWriterXML.WriteString("SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT")
         Else
            objWriterXML.WriteString(mCodAtvSAT)
         End If
         objWriterXML.WriteEndElement()

         objWriterXML.WriteStartElement("numeroCaixa")
         ' Val("001") gives 1, and Format with "000" turns it back into "001", so numeroCaixa is
         ' always three digits.
         objWriterXML.WriteString(Format(Val(lsCodCupFis), "000"))
         objWriterXML.WriteEndElement()

         'Elemento TAG que fecha as informaçoes de identificação da nota fiscal.
         objWriterXML.WriteEndElement()
         '-----------------------------------------------------------
         'FIM NOTA FISCAL ELETRONICA
         '-----------------------------------------------------------

         '-----------------------------------------------------------
         'INICIO DADOS DO EMITENTE ELETRÔNICA
         '-----------------------------------------------------------
         'Elemento TAG para informar os dados do emitente
         objWriterXML.WriteStartElement("emit")
         objWriterXML.WriteStartElement("CNPJ")
         ' In emit, model 0 also gets a fixed CNPJ. Only models other than 0, 2 and 4 write the
         ' company's DocCGC.
         If mModeloSAT = 2 Then
            objWriterXML.WriteString("61099008000141")
         ElseIf mModeloSAT = 4 Then
            objWriterXML.WriteString("53485215000106")
         ElseIf mModeloSAT = 0 Then
            objWriterXML.WriteString("11111111111111")
         Else
            objWriterXML.WriteString(mDocCGC)
         End If
         objWriterXML.WriteEndElement()

         'Elemento TAG para informação da Inscrição Estadual
         objWriterXML.WriteStartElement("IE")
         ' Models 0 and 2 share one fixed IE and model 4 has its own. Only other models write the
         ' company's DocIES.
         If mModeloSAT = 0 Or mModeloSAT = 2 Then
            objWriterXML.WriteString("111111111111")
         ElseIf mModeloSAT = 4 Then
            objWriterXML.WriteString("111072115110")
         Else
            objWriterXML.WriteString(mDocIES)
         End If
         objWriterXML.WriteEndElement()

         ' cRegTribISSQN is written, always with "1", only for Simples Nacional companies. Under
         ' CodCRT 3 the tag is left out.
         If mnFlaSN Then
            'Regime de Trbutação do ISSQN, encaminhar com '1', Prestação sem impostos e outros inserir Regime 2 a 5 no LayOut, 6 é para uso interno, não passar.
            '1 - micro empresario individual - MEI
            '2 - Empresário individual (EI), empresa individual de responsabilidade limitada (EIRELI) e empresa de pequeno porte (EPP) optantes pelo Simples Nacional;
            '3 - Microempresa municipal (ME);
            '4 - Estimativa;
            '5 - Sociedade de profissionais
            objWriterXML.WriteStartElement("cRegTribISSQN")
            objWriterXML.WriteString("1")
            objWriterXML.WriteEndElement()
         End If

         'Indicador do Rateio do Desconto sobre o Subtotal dos Items
         objWriterXML.WriteStartElement("indRatISSQN")
         ' indRatISSQN is always "N", whatever the company regime.
         objWriterXML.WriteString("N")
         objWriterXML.WriteEndElement()
         '--------------------------------
         'Elemento TAG que fecha os dados do emitente.
         objWriterXML.WriteEndElement()
         '-----------------------------------------------------------
         'FIM DADOS DO EMITENTE ELETRÔNICA
         '-----------------------------------------------------------

         '-----------------------------------------------------------
         'INICIO DADOS DO CLIENTE
         '-----------------------------------------------------------
         objWriterXML.WriteStartElement("dest")

         ' dest is always opened and closed, so a customer without a document gives an empty dest
         ' element. A trimmed length above 11 is written as CNPJ and 1 to 11 as CPF. The value is
         ' written untrimmed, and a value of spaces only writes neither tag.
         If mCPFCNPJ <> "" Then
            'Elemento TAG para informação do CPF/CNPJ do Destinatário
            If Len(Trim(mCPFCNPJ)) > 11 Then
               objWriterXML.WriteStartElement("CNPJ")
               objWriterXML.WriteString(mCPFCNPJ)
               objWriterXML.WriteEndElement()
            ElseIf Len(Trim(mCPFCNPJ)) > 0 And Len(Trim(mCPFCNPJ)) <= 11 Then
               objWriterXML.WriteStartElement("CPF")
               objWriterXML.WriteString(mCPFCNPJ)
               objWriterXML.WriteEndElement()
            End If

            'Elemento TAG para informação da Razão Social do Destinatário
            If Trim(mNomeCli) <> "" And Len(Trim(mNomeCli)) > 2 Then
               objWriterXML.WriteStartElement("xNome")
               objWriterXML.WriteString(gFunTrataStringXML(gFunTiraAcento(Mid(Trim(mNomeCli), 1, 60))))
               objWriterXML.WriteEndElement()
            End If
         End If

         'Elemento TAG que fecha os dados do cliente.
         objWriterXML.WriteEndElement()

         '-----------------------------------------------------------
         'INICIO DO DETALHE DOS ITENS DO PEDIDO DE VENDA.
         '-----------------------------------------------------------
         Dim lTotgVlrDAnf As Decimal = 0
         ' Three running totals are kept: the sum of item totals (used for the payment amount),
         ' the federal or import approximate tax (P00), and the state approximate tax (PRD). The
         ' two tax totals feed the "Trib aprox" text at the end.
         Dim lTotgVlrDAnfP00 As Decimal = 0
         Dim lTotgVlrDAnfPRD As Decimal = 0

         ' The item query repeats the count query's filter, so the det entries match the count
         ' checked at the top. VlrUnit is computed in SQL as VlrTotal divided by Qtde.
         mstrSQL = ""
         mstrSQL = mstrSQL & "SELECT  "
         mstrSQL = mstrSQL & "    ITE.SeqReg, "
         mstrSQL = mstrSQL & "    ITE.CodMat AS CodMat, "
         mstrSQL = mstrSQL & "    PRO.CodInt AS CodInt, "
         mstrSQL = mstrSQL & "    PRO.CodEAN,  "
         mstrSQL = mstrSQL & "    PRO.Descricao  AS Descricao, "
         mstrSQL = mstrSQL & "    COALESCE(CLA.CodClasExt, '')  AS CodClasExt, "
         mstrSQL = mstrSQL & "    COALESCE(CLA.CEST ,'') AS CEST, "
         mstrSQL = mstrSQL & "    PRO.SitTrib AS SitTrib, "
         mstrSQL = mstrSQL & "    PRO.UN AS UN,  "
         mstrSQL = mstrSQL & "    PRO.CodEANun,  "
         mstrSQL = mstrSQL & "    ITE.Qtde,  "
         mstrSQL = mstrSQL & "    ITE.VlrTotal / ITE.Qtde AS VlrUnit, "
         mstrSQL = mstrSQL & "    ITE.VlrTotal, "
         mstrSQL = mstrSQL & "    CLA.IndIBPT_NAC, "
         mstrSQL = mstrSQL & "    CLA.IndIBPT_IMP, "
         mstrSQL = mstrSQL & "    CLA.IndIBPT_EST, "
         mstrSQL = mstrSQL & "    CLA.AliPIS AS AliPIS_ClaFis, "
         mstrSQL = mstrSQL & "    CLA.AliCofins AS AliCofins_ClaFis, "
         mstrSQL = mstrSQL & "    EMP.AliPIS, "
         mstrSQL = mstrSQL & "    EMP.AliCofins "
         mstrSQL = mstrSQL & " FROM  "
         mstrSQL = mstrSQL & "   StMovPedVenda PED "
         mstrSQL = mstrSQL & "   LEFT JOIN StMovItemPed ITE "
         mstrSQL = mstrSQL & "      ON ITE.TipMov = 'VEND' AND "
         mstrSQL = mstrSQL & "         ITE.SeqEmp = PED.SeqEmp AND "
         mstrSQL = mstrSQL & "         ITE.CodLoj = PED.CodLoj AND "
         mstrSQL = mstrSQL & "         ITE.CodMov = PED.CodMov "
         mstrSQL = mstrSQL & "   LEFT JOIN StCadPro PRO "
         mstrSQL = mstrSQL & "      ON PRO.CodPrd = ITE.CodMat  "
         mstrSQL = mstrSQL & "   LEFT JOIN SysClasFiscal CLA "
         mstrSQL = mstrSQL & "      ON CLA.CodClas = PRO.ClasFis "
         mstrSQL = mstrSQL & "   LEFT JOIN SysEmpresa EMP "
         mstrSQL = mstrSQL & "      ON EMP.SeqReg = PED.SeqEmp "
         mstrSQL = mstrSQL & " WHERE  "
         mstrSQL = mstrSQL & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " AND "
         mstrSQL = mstrSQL & "   COALESCE(PRO.ClasFis,'') <> '' AND "
         mstrSQL = mstrSQL & "   ITE.QTDE > 0 "


         ' The Finally block closes mConnectSys on every way out of the item loop, including an
         ' exception thrown while a tag is being written.
         Try
         If gSubOpenDynaset(gDbSys, mstrSQL, mDbDynaset) Then
            ' K numbers the det entries from 1 in the order the reader returns the rows.
            K = 1
            Do While mDbDynaset.Read
               Dim mDbDynIcms As SqlClient.SqlDataReader = Nothing
               ' lsOrig is the first character of SitTrib and becomes the Orig value of the ICMS
               ' group. lsCstOri starts as the full SitTrib and is then remapped, and the remapped
               ' code drives both the CFOP lookup and the ICMS group chosen.
               Dim lsOrig As String = Mid(gFunMostra(mDbDynaset, "SitTrib", ""), 1, 1)
               Dim lsCstOri As String = gFunMostra(mDbDynaset, "SitTrib", "")
               Dim lsCodCfo As String = ""
               Dim lsAliIcms As Decimal = 0
               Dim lsValTotItem As Decimal = gFunMostra(mDbDynaset, "VlrTotal", 0)
               Dim lsValTotItemImp1 As Decimal = 0
               Dim lsValTotItemImp3 As Decimal = 0

               '# mFunVerificaCST_CSSOSN TRATA OS CODIGOS DE CSOSN QUE INDICADOS NA CLASSIFICAÇÃO FISCAL ALTERNA ENTRE 102 PARA 102 E O NOVO 900.
               lsCstOri = mFunVerificaCST_CSSOSN(lsCstOri)

               ' An empty SitTrib gives origin "0", which also selects the national IBPT rate
               ' below.
               If lsOrig = "" Then lsOrig = "0"

               ' Looks up the CFOP and ICMS rate among the operation natures flagged with FlaECF =
               ' 1 for this CST. For "00", rows with an empty or null CST also match. Only the
               ' first row read is used, and with no ORDER BY, which matching row comes first is
               ' left to the database.
               mstrSQL = ""
               mstrSQL = mstrSQL & "SELECT "
               mstrSQL = mstrSQL & "   A.CodCfo, "
               mstrSQL = mstrSQL & "   A.AliICMS, "
               mstrSQL = mstrSQL & "   A.AliCofins, "
               mstrSQL = mstrSQL & "   A.AliPIS, "
               mstrSQL = mstrSQL & "   A.AliICMSCreSN "
               mstrSQL = mstrSQL & "FROM "
               mstrSQL = mstrSQL & "   SysNatOperacao A "
               mstrSQL = mstrSQL & "WHERE "
               mstrSQL = mstrSQL & "   A.FlaECF = 1 AND "
               If lsCstOri = "00" Then
                  mstrSQL = mstrSQL & "   (COALESCE(A.CST,'') = '" & Replace(lsCstOri, "'", "''") & "' OR COALESCE(A.CST,'') = '') "
               Else
                  mstrSQL = mstrSQL & "   A.CST = '" & Replace(lsCstOri, "'", "''") & "' "
               End If

               ' When this query does not open, lsCodCfo stays "" and lsAliIcms stays 0, and the
               ' item is still written with an empty CFOP.
               If gSubOpenDynaset(mConnectSys, mstrSQL, mDbDynIcms) Then
                  If mDbDynIcms.Read Then
                     lsCodCfo = Mid(gFunMostra(mDbDynIcms, "CodCfo", ""), 1, 4)
                     lsAliIcms = gFunMostra(mDbDynIcms, "AliICMS", 0)
                  Else
                     ' An item whose CST has no matching operation nature stops the whole sale.
                     ' Both readers, both connections and the XML writer are closed, and the
                     ' partly written XML stays in Temporario without being sent.
                     gFunTransmiteSAT = False
                     vMsgErro = "CFOP inexistente para a CST [" & lsCstOri & "] "
                     mDbDynIcms.Close()
                     mDbDynaset.Close()
                     gDbSys.Close()
                     mConnectSys.Close()
                     objWriterXML.Close()
                     Exit Function
                  End If
                  mDbDynIcms.Close()
               End If

               ' Origins 0, 3, 4, 5 and 8 use the national IBPT rate and all others use the import
               ' rate. Both add to the same federal total. For example, VlrTotal 33.00 at a rate
               ' of 13.45 gives 33.00 × 13.45 / 100 = 4.4385, which Round brings to 4.44.
               If lsOrig = "0" Or lsOrig = "3" Or lsOrig = "4" Or lsOrig = "5" Or lsOrig = "8" Then
                  lsValTotItemImp1 = Round(gFunMostra(mDbDynaset, "VlrTotal", 0) * gFunMostra(mDbDynaset, "IndIBPT_NAC", 0) / 100, 2)
                  lTotgVlrDAnfP00 = lTotgVlrDAnfP00 + lsValTotItemImp1
               Else
                  lsValTotItemImp1 = Round(gFunMostra(mDbDynaset, "VlrTotal", 0) * gFunMostra(mDbDynaset, "IndIBPT_IMP", 0) / 100, 2)
                  lTotgVlrDAnfP00 = lTotgVlrDAnfP00 + lsValTotItemImp1
               End If

               ' The state approximate tax always uses IndIBPT_EST, whatever the origin. For
               ' example, 33.00 at 18.00 gives 5.94.
               lsValTotItemImp3 = Round(gFunMostra(mDbDynaset, "VlrTotal", 0) * gFunMostra(mDbDynaset, "IndIBPT_EST", 0) / 100, 2)
               lTotgVlrDAnfPRD = lTotgVlrDAnfPRD + lsValTotItemImp3

               'Acumula o valor do produto, pois esta rotina na SEFAZ-SP não faz rateio por produto.
               lTotgVlrDAnf = lTotgVlrDAnf + gFunMostra(mDbDynaset, "VlrTotal", 0)

               'IDENTIFICAÇÃO DO DETALHE (PRODUTOS)
               'Inicio do detalhe dos itens (produtos)
               objWriterXML.WriteStartElement("det")
               ' Trim(K) turns the counter into text, so the first item gets nItem="1".
               objWriterXML.WriteAttributeString("nItem", Trim(K))

               ' Início dos dados da mercadoria ou serviço.
               '-----------------------------------------------------------
               objWriterXML.WriteStartElement("prod")

               'Elemento TAG que informa o codigo do produto.
               objWriterXML.WriteStartElement("cProd")
               ' mCodMatInt is a string compared with the number 0, so a parameter of "0" selects
               ' CodMat and any other numeric value selects CodInt.
               If mCodMatInt = 0 Then
                  objWriterXML.WriteString(gFunRetHTML(gFunMostra(mDbDynaset, "CodMat", "")))
               Else
                  objWriterXML.WriteString(gFunRetHTML(gFunMostra(mDbDynaset, "CodInt", "")))
               End If
               objWriterXML.WriteEndElement()

               'Elemento TAG que informa o nome do produto.
               objWriterXML.WriteStartElement("xProd")
               objWriterXML.WriteString(gFunRetHTML(gFunMostra(mDbDynaset, "Descricao", "")))
               'Fecha TAG do nome do produto.
               objWriterXML.WriteEndElement()

               'Elemento TAG que informa o Código Fiscal da mercadoria (produto).
               objWriterXML.WriteStartElement("NCM")
               objWriterXML.WriteString(gFunRetornaNumero(gFunMostra(mDbDynaset, "CodClasExt", "")))
               'Fecha TAG do Código Fiscal da mercadoria (produto).
               objWriterXML.WriteEndElement()

               ' The CFOP comes from the lookup above, cut to four characters. It is empty when
               ' the lookup query did not open.
               objWriterXML.WriteStartElement("CFOP")
               objWriterXML.WriteString(lsCodCfo)
               objWriterXML.WriteEndElement()

               'Elemento TAG que informa a unidade de medida do produto.
               objWriterXML.WriteStartElement("uCom")
               objWriterXML.WriteString(gFunMostra(mDbDynaset, "UN", ""))
               objWriterXML.WriteEndElement()

               'Elemento TAG que informa a quantidade da mercadoria.
               objWriterXML.WriteStartElement("qCom")
               ' Format follows the machine's decimal separator, so any comma is replaced with a
               ' dot. A quantity of 2 becomes "2,0000" under a comma locale and ends up as
               ' "2.0000".
               objWriterXML.WriteString(gFunStrSubstitui(Format(gFunMostra(mDbDynaset, "Qtde", 0), "0.0000"), ",", "."))
               objWriterXML.WriteEndElement()

               'Elemento TAG que informa o valor unitário da mercadoria.
               objWriterXML.WriteStartElement("vUnCom")
               ' The unit value is cut to 2 decimals, never rounded up. A total of 10.00 over a quantity of 3 is
               ' written as "3.33".
               objWriterXML.WriteString(gFunStrSubstitui(Format(Int(gFunMostra(mDbDynaset, "VlrUnit", 0) * 100) / 100, "0.00"), ",", "."))
               objWriterXML.WriteEndElement()

               objWriterXML.WriteStartElement("indRegra")
               ' indRegra is always "A" for every item.
               objWriterXML.WriteString("A")
               objWriterXML.WriteEndElement()

               objWriterXML.WriteEndElement()
               '---------------------------------------------------------------
               objWriterXML.WriteStartElement("imposto")

               'Inicio tag: total impostos
               '----------------------------------
               If lsValTotItemImp1 <> 0 Or lsValTotItemImp3 <> 0 Then
                  ' vItem12741 is written only when at least one approximate tax is non-zero, and
                  ' it holds their sum. With 4.44 federal and 5.94 state it is "10.38".
                  objWriterXML.WriteStartElement("vItem12741")
                  objWriterXML.WriteString(gFunStrSubstitui(Format(lsValTotItemImp1 + lsValTotItemImp3, "0.00"), ",", "."))
                  objWriterXML.WriteEndElement()
               End If

               'Inicio tag: total icms
               '----------------------------------
               objWriterXML.WriteStartElement("ICMS")

               'Define TAG do situação tributária do ICMS de acordo com o enquadramento da empresa (REGIME NORMAL "00" OU SIMPLES NACIONAL "SN100").
               'Gerando o XML com a TAG para as empresas não optantes pelo SIMPLES NACIONAL
               If lsCstOri = "00" Or lsCstOri = "20" Or lsCstOri = "90" Then
                  ' Regime-normal CSTs 00, 20 and 90 all go into ICMS00 with the rate from the
                  ' lookup. 40, 41 and 60 go into ICMS40 without a rate. The Simples Nacional
                  ' codes 102, 300, 400 and 500 share ICMSSN102, and 900 gets ICMSSN900 with a
                  ' rate. Any other code leaves the ICMS element empty.
                  objWriterXML.WriteStartElement("ICMS00")
                  objWriterXML.WriteStartElement("Orig")
                  objWriterXML.WriteString(lsOrig)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString(lsCstOri)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("pICMS")
                  objWriterXML.WriteString(gFunStrSubstitui(Format(lsAliIcms, "0.00"), ",", "."))
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               ElseIf lsCstOri = "40" Or lsCstOri = "41" Or lsCstOri = "60" Then
                  objWriterXML.WriteStartElement("ICMS40")
                  objWriterXML.WriteStartElement("Orig")
                  objWriterXML.WriteString(lsOrig)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString(lsCstOri)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               ElseIf lsCstOri = "102" Or lsCstOri = "300" Or lsCstOri = "400" Or lsCstOri = "500" Then
                  objWriterXML.WriteStartElement("ICMSSN102")
                  objWriterXML.WriteStartElement("Orig")
                  objWriterXML.WriteString(lsOrig)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("CSOSN")
                  objWriterXML.WriteString(lsCstOri)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               ElseIf lsCstOri = "900" Then
                  objWriterXML.WriteStartElement("ICMSSN900")
                  objWriterXML.WriteStartElement("Orig")
                  objWriterXML.WriteString(lsOrig)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("CSOSN")
                  objWriterXML.WriteString(lsCstOri)
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("pICMS")
                  objWriterXML.WriteString(gFunStrSubstitui(Format(lsAliIcms, "0.00"), ",", "."))
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               End If

               'Fim DA SITUAÇÃO TRIBUTÁRIA DO ICMS.
               '----------------------------------------------

               'Fecha TAG ICMS.
               objWriterXML.WriteEndElement()
               '-----------------------------------------------------------

               '*****************************************************
               ' LEIAUTE DO PIS
               '*****************************************************
               objWriterXML.WriteStartElement("PIS")

               ' PIS uses the company rate read in the header, not a rate from the item's class.
               ' Simples Nacional always gets PISSN with CST 49. Otherwise a rate above 0 gives
               ' PISAliq on the item total, and a zero rate gives PISNT with CST 07.
               If mnFlaSN Then
                  objWriterXML.WriteStartElement("PISSN")
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString("49")
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               ElseIf mAliPIS > 0 Then
                  objWriterXML.WriteStartElement("PISAliq")
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString("01")
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("vBC")
                  objWriterXML.WriteString(gFunStrSubstitui(Format(gFunMostra(mDbDynaset, "VlrTotal", 0), "0.00"), ",", "."))
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("pPIS")
                  ' The stored rate is a percentage, and the tag takes a fraction with four
                  ' decimals, so 1.65 is written as "0.0165".
                  objWriterXML.WriteString(gFunStrSubstitui(Format(mAliPIS / 100, "0.0000"), ",", "."))
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               Else
                  objWriterXML.WriteStartElement("PISNT")
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString("07")
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               End If
               objWriterXML.WriteEndElement()
               '-----------------------------------------------------------

               '*****************************************************
               ' LEIAUTE DO COFINS
               '*****************************************************
               objWriterXML.WriteStartElement("COFINS")

               ' COFINS follows the same three-way rule as PIS, with the company COFINS rate. For
               ' example, 7.6 is written as "0.0760".
               If mnFlaSN Then
                  objWriterXML.WriteStartElement("COFINSSN")
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString("49")
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               ElseIf mAliCOFINS > 0 Then
                  objWriterXML.WriteStartElement("COFINSAliq")
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString("01")
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("vBC")
                  objWriterXML.WriteString(gFunStrSubstitui(Format(gFunMostra(mDbDynaset, "VlrTotal", 0), "0.00"), ",", "."))
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteStartElement("pCOFINS")
                  objWriterXML.WriteString(gFunStrSubstitui(Format(mAliCOFINS / 100, "0.0000"), ",", "."))
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               Else
                  objWriterXML.WriteStartElement("COFINSNT")
                  objWriterXML.WriteStartElement("CST")
                  objWriterXML.WriteString("07")
                  objWriterXML.WriteEndElement()
                  objWriterXML.WriteEndElement()
               End If
               objWriterXML.WriteEndElement()

               'Fecha TAG impostos.
               objWriterXML.WriteEndElement()
               '-----------------------------------------------------------

               objWriterXML.WriteEndElement()
               '-----------------------------------------------------------
               'FIM DETALHE DOS ITENS.
               '-----------------------------------------------------------
               K = K + 1
            Loop
            ' The item reader is closed once the last row is read. The XML writer stays open,
            ' because total, pgto and infAdic still have to be written.
            mDbDynaset.Close()
         End If
         Finally
            ' Closing here comes after the last CFOP lookup, since nothing after the item loop
            ' uses mConnectSys.
            mConnectSys.Close()
         End Try

         '-----------------------------------------------------------
         'INICIO DO FECHAMENTO DO PEDIDO DE VENDA.
         '-----------------------------------------------------------
         objWriterXML.WriteStartElement("total")
         'totais
         objWriterXML.WriteEndElement()
         'Fecha TOTAL
         '----------------------------------

         'Forma de Pagamento
         objWriterXML.WriteStartElement("pgto")
         'pagamento da mercadoria
         objWriterXML.WriteStartElement("MP")
         'forma de pagamento - '01' - DINHEIRO, '02' - CHEQUE, '03' - CARTAO DE CREDITO, '04' - CARTAO DE DEBITO.
         objWriterXML.WriteStartElement("cMP")
         ' The sale is always sent as a single payment with code "01", whatever was actually used
         ' to pay.
         objWriterXML.WriteString("01")
         objWriterXML.WriteEndElement()
         'valor total do pedido de venda
         objWriterXML.WriteStartElement("vMP")
         ' vMP is the sum of the item VlrTotal values, not of the truncated vUnCom times qCom. A
         ' single item of 10.00 over quantity 3 gives vMP "10.00", while vUnCom shows "3.33".
         objWriterXML.WriteString(gFunStrSubstitui(Format(lTotgVlrDAnf, "0.00"), ",", "."))
         'Fecha TAG 
         objWriterXML.WriteEndElement()
         'Fecha TAG 
         objWriterXML.WriteEndElement()
         'Fecha TAG pagamento da mercadoria
         objWriterXML.WriteEndElement()
         '----------------------------------

         'INFORMAÇÕES COMPLEMENTARES
         Dim lAD_ICM_SN As String = ""

         ' The company's DadAdiCFe text, when present, opens the additional information and is
         ' followed by a space.
         If mDadAdiIcmsSN <> "" Then lAD_ICM_SN = mDadAdiIcmsSN & " "

         If lTotgVlrDAnfP00 > 0 Or lTotgVlrDAnfPRD > 0 Then
            ' These amounts are formatted with the machine's regional settings and, unlike the XML
            ' numbers, their separators are not replaced. A federal total of 1234.5 appears as
            ' "1,234.50" or "1.234,50" depending on the locale.
            lAD_ICM_SN = lAD_ICM_SN & "Trib aprox R$: " & Format(lTotgVlrDAnfP00, "#,##0.00") & " Federal e R$ " & Format(lTotgVlrDAnfPRD, "#,##0.00") & " Estadual. "
            lAD_ICM_SN = lAD_ICM_SN & "Fonte: IBPT " & mIBPT_CODE
         End If

         'INFORMAÇÕES COMPLEMENTARES
         If lAD_ICM_SN <> "" Then
            ' infAdic is written only when there is some text. The text has its accents removed
            ' and is escaped before writing.
            objWriterXML.WriteStartElement("infAdic")
            objWriterXML.WriteStartElement("infCpl")
            objWriterXML.WriteString(gFunTrataStringXML(gFunTiraAcento(lAD_ICM_SN)))
            objWriterXML.WriteEndElement()
            objWriterXML.WriteEndElement()
         End If

         '-----------------------------------------------------------
         'FIM DO FECHAMENTO DO PEDIDO DE VENDA.
         '-----------------------------------------------------------

         'FIM DOS DADOS DA NOTA FISCAL DO tag infCFe.
         objWriterXML.WriteEndElement()

         'FIM DOS DADOS DA NOTA FISCAL DO tag TAG PRINCIPAL.
         objWriterXML.WriteEndElement()

         'FECHAMENTO DO OBJETO (gera o arquivo com o conteúdo carregado)
         objWriterXML.Flush()
         ' Closing the writer finishes the file, and this must happen before the request names its
         ' path, because the request only points to the file.
         objWriterXML.Close()

         '-----------------------------------------------------------

         mCOD_SESSAO_ENV = SAT_GeraSessao()

         ' The session number, prefixed with "SAT", names the request and response files for this
         ' sale.
         mCodSessaoTMP = "SAT" & Trim(mCOD_SESSAO_ENV)

         ' Any earlier response or request under the same session name is deleted, so leftover
         ' files from an earlier run are not mistaken for this sale's exchange.
         If Dir(lPathTMP & "\RESP\" & mCodSessaoTMP & ".RES", FileAttribute.Normal) <> "" Then Kill(lPathTMP & "\RESP\" & mCodSessaoTMP & ".RES")
         If Dir(lPathTMP & "\REQ\" & mCodSessaoTMP & ".REQ", FileAttribute.Normal) <> "" Then Kill(lPathTMP & "\REQ\" & mCodSessaoTMP & ".REQ")

         'GRAVA SAT_Status = 3 "ENVIADO DADOS DE VENDA"
         mnSAT_STATUS = 3
         mTMP = ""
         ' Each assignment in mTMP ends with " ;" followed by a null character, and
         ' gFunInsertUpdate2 turns the list into the SET clause. Status 3 is stored before the
         ' request file exists, so an order whose request then fails still shows status 3.
         mTMP = mTMP & "SAT_Status     = " & Trim(mnSAT_STATUS) & " ;" & vbNullChar & "  "
         mTMP = mTMP & "COD_SESSAO_ENV = '" & mCOD_SESSAO_ENV & "' ;" & vbNullChar & "  "
         '----------------------------------------------------
         mstrSQL = ""
         mstrSQL = mstrSQL & "UPDATE StMovPedVenda SET " & gFunInsertUpdate2(mTMP, 1) & " "
         ' Str puts a leading space before a positive number, so order 42 gives "WHERE SeqReg =
         ' 42".
         mstrSQL = mstrSQL & "WHERE SeqReg = " & Str(vSeqRegPed) & ""
         gSubExecutaSQL(gDbSys, mstrSQL, True)

         Dim vFileNumber As Integer = FreeFile()

         mCodSessaoTMP = "SAT" & Trim(mCOD_SESSAO_ENV)

         Try
            ' Stale .REQ and .tmp files with this session name are removed before writing.
            If Dir$(lPathTMP & "\REQ\" & mCodSessaoTMP & ".REQ") <> "" Then
               Kill(lPathTMP & "\REQ\" & mCodSessaoTMP & ".REQ")
            End If
            If Dir$(lPathTMP & "\REQ\" & mCodSessaoTMP & ".tmp") <> "" Then
               Kill(lPathTMP & "\REQ\" & mCodSessaoTMP & ".tmp")
            End If
            ' The request is written to a .tmp file and renamed to .REQ only after it is closed,
            ' so a .REQ file with this name appears only after all three lines are in it.
            FileOpen(vFileNumber, lPathTMP & "\REQ\" & mCodSessaoTMP & ".tmp", OpenMode.Output) 'Abre o .tmp para Escrita

            'MONTA LAYOUT DA PRIMEIRA LINHA DO ARQUIVO
            PrintLine(vFileNumber, "EnviarDadosVenda")

            ' The second and third lines give the session number and the full path of the XML in
            ' Temporario.
            PrintLine(vFileNumber, mCOD_SESSAO_ENV)
            PrintLine(vFileNumber, lPathTMP & "\Temporario\" & mNomeArq)

            FileClose(vFileNumber) 'Fecha o arquivo

            ' RenameFile takes only the new file name, not a path, so the .REQ stays in the REQ
            ' folder.
            My.Computer.FileSystem.RenameFile(lPathTMP & "\REQ\" & mCodSessaoTMP & ".tmp", mCodSessaoTMP & ".REQ")
         Catch ex As Exception
            ' A failure while writing the request returns False with the exception text after
            ' "SAT:", and the order stays at status 3.
            vMsgErro = "SAT:" & ex.Message
            gFunTransmiteSAT = False
            Exit Function
         End Try

         Dim vTemp As String = ""
         Dim vCodigoDeRetorno As String
         Dim vMENSAGEMSEFAZ As String
         Dim vCodRet As String
         Dim vMsgRet As String

         ' The response is read from RESP under the session name into vTemp, a pipe-delimited text
         ' whose fields are taken in order by repeated gFunPegaPalDelimitado calls. The field
         ' layout differs between the failure and success branches.
         If Not SAT_ReceberDadosVenda(lPathTMP & "\RESP\" & mCodSessaoTMP & ".RES", vTemp, vMsgErro, mCOD_SESSAO_ENV) Then
            ' On failure the fields read are a return code, then a SEFAZ text, then the code that
            ' selects a rejection message, and then a free-text detail.
            vCodigoDeRetorno = gFunPegaPalDelimitado(vTemp, "|")
            vMENSAGEMSEFAZ = gFunPegaPalDelimitado(vTemp, "|")
            vCodRet = gFunPegaPalDelimitado(vTemp, "|")

            ' "ESYNC" in the second field means the SAT was not reached. The function returns
            ' without moving the order to status 4, so it stays at 3.
            If vMENSAGEMSEFAZ = "ESYNC" Then
               vMsgErro = "Não foi possível comunicar com o SAT, verifique se o sincronizador está ativo na Central"
               gFunTransmiteSAT = False
               Exit Function
            End If
            Dim strTMP As String = gFunPegaPalDelimitado(vTemp, "|")
            ' The message starts with the receiver's own error text. A code other than "0000" adds
            ' the code in parentheses with its rejection text, and the detail field is always
            ' added last on its own line.
            vMsgRet = vMsgErro
            If vCodRet <> "0000" Then
               vMsgRet = vMsgRet & System.Environment.NewLine & "(" & vCodRet & ")" & SAT_MsgRejeicaoVenda(vCodRet)
            End If

            vMsgRet = vMsgRet & System.Environment.NewLine & strTMP

            ' A rejection is recorded as status 4 with the same session number, and the built
            ' message replaces vMsgErro before False is returned.
            mnSAT_STATUS = 4
            mTMP = ""
            mTMP = mTMP & "SAT_Status     = " & Trim(mnSAT_STATUS) & " ;" & vbNullChar & "  "
            mTMP = mTMP & "COD_SESSAO_ENV = '" & mCOD_SESSAO_ENV & "' ;" & vbNullChar & "  "
            '----------------------------------------------------
            mstrSQL = ""
            mstrSQL = mstrSQL & "UPDATE StMovPedVenda SET " & gFunInsertUpdate2(mTMP, 1) & " "
            mstrSQL = mstrSQL & "WHERE "
            mstrSQL = mstrSQL & "   SeqReg = " & Str(vSeqRegPed) & " "
            gSubExecutaSQL(gDbSys, mstrSQL, True)
            vMsgErro = vMsgRet
            gFunTransmiteSAT = False
            Exit Function
         Else
            ' The success layout, in order: session, return code, SEFAZ code, SAT message, code,
            ' message, Base64 CFe, timestamp, query key, total, CPF/CNPJ, QR signature.
            mCOD_SESSAO_ENV = gFunPegaPalDelimitado(vTemp, "|")
            vCodigoDeRetorno = gFunPegaPalDelimitado(vTemp, "|")
            vMENSAGEMSEFAZ = gFunPegaPalDelimitado(vTemp, "|")
            Dim vMsgSAT As String = gFunPegaPalDelimitado(vTemp, "|")
            vCodRet = gFunPegaPalDelimitado(vTemp, "|")
            vMsgRet = gFunPegaPalDelimitado(vTemp, "|")
            Dim vArquivoCFe As String = gFunPegaPalDelimitado(vTemp, "|")
            Dim vTimeStamp As String = gFunPegaPalDelimitado(vTemp, "|")
            Dim vSAT_chaveConsulta As String = gFunPegaPalDelimitado(vTemp, "|")
            ' The key drops the first three characters of the query key. The SAT series is nine
            ' characters starting at position 23 of that key, and the coupon number is the six
            ' characters starting at position 32.
            Dim mTMP_ChaveCFe As String = Mid(vSAT_chaveConsulta, 4)
            Dim mTMP_CodSerieSAT As String = Mid(mTMP_ChaveCFe, 23, 9)
            Dim mTMP_CodNFCFeSAT As String = Mid(mTMP_ChaveCFe, 32, 6)
            Dim vvalorTotalCFe As String = gFunPegaPalDelimitado(vTemp, "|")
            Dim vCPFCNPJValue As String = gFunPegaPalDelimitado(vTemp, "|")
            Dim vassinaturaQRCODE As String = gFunPegaPalDelimitado(vTemp, "|")

            ' An empty query key, QR signature or derived key is treated as no response. The
            ' function returns False and leaves the order at status 3.
            If Trim(vSAT_chaveConsulta) = "" Or Trim(vassinaturaQRCODE) = "" Or Trim(mTMP_ChaveCFe) = "" Then
               vMsgErro = "Erro: SAT não retornou uma resposta!"
               gFunTransmiteSAT = False
               Exit Function
            End If

            Dim bytArq As Byte()

            ' FromBase64String throws a FormatException on text that is not valid Base64. No
            ' handler wraps it here.
            bytArq = Convert.FromBase64String(vArquivoCFe)

            'Gera arquivo no disco....
            Dim writer As System.IO.FileStream
            ' FileMode.CreateNew throws an IOException when a file with this key already exists in
            ' Autorizados, so an existing authorized XML is never overwritten.
            writer = New IO.FileStream(lPathTMP & "\Autorizados\AD" & mTMP_ChaveCFe & ".XML", IO.FileMode.CreateNew)
            writer.Write(bytArq, 0, bytArq.Length)
            writer.Close()

            mnSAT_STATUS = 5
            mTMP = ""
            ' Single quotes in each returned value are doubled before the value goes into the SQL
            ' text. The coupon number stored here is what makes later calls on this order skip to
            ' printing.
            mTMP = mTMP & "nserieSAT = '" & Replace(mTMP_CodSerieSAT, "'", "''") & "' ;" & vbNullChar
            mTMP = mTMP & "CodCupFis = '" & Replace(mTMP_CodNFCFeSAT, "'", "''") & "' ;" & vbNullChar
            mTMP = mTMP & "SAT_Status = " & Trim(mnSAT_STATUS) & " ;" & vbNullChar & "  "
            ' The third response field is stored in COD_RET_SEFAZ and the fourth in MSG_RET_SEFAZ.
            mTMP = mTMP & "COD_RET_SEFAZ = '" & Replace(vMENSAGEMSEFAZ, "'", "''") & "' ;" & vbNullChar & "  "
            mTMP = mTMP & "MSG_RET_SEFAZ = '" & Replace(vMsgSAT, "'", "''") & "' ;" & vbNullChar & "  "
            mTMP = mTMP & "SAT_timestamp = '" & Replace(vTimeStamp, "'", "''") & "' ;" & vbNullChar & "  "
            mTMP = mTMP & "SAT_chaveConsulta = '" & Replace(vSAT_chaveConsulta, "'", "''") & "' ;" & vbNullChar & "  "
            mTMP = mTMP & "SAT_valorTotalCFe = '" & Replace(vvalorTotalCFe, "'", "''") & "' ;" & vbNullChar & "  "
            mTMP = mTMP & "SAT_CPFCNPJValue = '" & Replace(vCPFCNPJValue, "'", "''") & "' ;" & vbNullChar & "  "
            mTMP = mTMP & "SAT_assinaturaQRCODE = '" & Replace(vassinaturaQRCODE, "'", "''") & "' ;" & vbNullChar & "  "
            '----------------------------------------------------
            mstrSQL = "UPDATE StMovPedVenda SET " & gFunInsertUpdate2(mTMP, 1) & " "
            mstrSQL = mstrSQL & "WHERE SeqReg = " & Str(vSeqRegPed) & ""
            gSubExecutaSQL(gDbSys, mstrSQL, True)
         End If

      End If

      ' Printing runs after a successful send and also directly for orders that already had a
      ' coupon number. Its result alone decides the final return value, and success clears
      ' vMsgErro.
      If Not PRT_ImprimeCFe(vServer, vDataBase, vLogin, vSenha, vSeqRegPed, vMsgErro) Then
         gFunTransmiteSAT = False
      Else
         vMsgErro = ""
         gFunTransmiteSAT = True
      End If

   End Function

End Class
