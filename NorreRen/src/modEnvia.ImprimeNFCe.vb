Option Compare Text

Imports System.IO
Imports System.Xml.XPath
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.SqlClient
Imports NorreRen.ImpFiscal

Imports Ionic.Zip
Imports Gma.QrCodeNet.Encoding
Imports Gma.QrCodeNet.Encoding.Windows.Forms

Partial Public Class modEnvia

    ''' <summary>
    ''' Prints the DANFE receipt for one sale order: it loads the issuing company and the order
    ''' header, picks a printer, prints the header, item lines, totals, payment, access key,
    ''' consumer, authorization data and QR code, then cuts the paper. It returns False with
    ''' vMSGErro set when the connection, the company lookup or the SysEmpresa query fails, and True
    ''' only after Finaliza completes. Exceptions raised after the connection opens are not caught
    ''' here, so they reach the caller; the Finally block still closes the connection.
    ''' </summary>
    Function gFunImprimeNFCe(ByVal vSeqRegPed As Integer, ByVal vLogin As String, ByVal vSenha As String, ByRef vMSGErro As String) As Boolean

        ' One connection serves all three queries and is closed in the Finally block on every exit
        ' after it has opened, including the early Exit Function paths.
        Dim ConnA1 As New SqlConnection
        Try
            ConnA1 = New SqlConnection(gConnectSys)
            ConnA1.Open()
        Catch ex As Exception
            ' A failed open returns before the outer Try, so the Finally block never runs for a
            ' connection that did not open.
            gFunImprimeNFCe = False
            vMSGErro = "Erro : " & ex.Message
            vMSGErro = gFunMsgErro(vMSGErro, mnTipAmb, "")
            Exit Function
        End Try

        Try
        ' The consultation URL comes from a stored setting, with the given address as the default,
        ' and is printed later under the access key.
        gURL_ConsultaNFCe = gFunPegaRegistro("NFCeConsultaNFCe", "https://homologacao.nfe.fazenda.sp.gov.br/ConsultaNFe/consulta/publica/ConsultarNFe.aspx", 1)

        Dim vPathFile As String
        vPathFile = gFunPegaRegistro("NFCe_Path", "C:\SyroLix", 1)

        ' Makes sure the Cupom subfolder exists under the configured path; CreateDirectory also
        ' creates any missing parent folders.
        If Not System.IO.Directory.Exists(vPathFile & "\Cupom") Then
            My.Computer.FileSystem.CreateDirectory(vPathFile & "\Cupom")
        End If

        Dim OraDynasetEmp As SqlDataReader = Nothing
        Dim OraDynasetPed As SqlDataReader
        Dim vInstrucao As String
        Dim vNomCli As String
        Dim vCodCgcCpfCli As String
        Dim vRazSoc As String
        Dim vNomFil As String
        Dim vCodCgcCpfFil As String
        Dim vEndNom As String
        Dim vEndNum As String
        Dim vEndCpl As String
        Dim vEndBai As String
        Dim vEndCid As String
        Dim vEndUFE As String
        Dim vEndCEP As String
        Dim vNumTelEmp As String
        Dim vDocIES As String
        Dim vnItem As Integer
        Dim vValBasCalIcms As Decimal
        Dim vValProIcms As Decimal
        Dim vValIcms As Decimal
        Dim vValBasCalIpi As Decimal
        Dim vValProIpi As Decimal
        Dim vValIpi As Decimal

        vNomCli = ""
        vCodCgcCpfCli = ""
        vRazSoc = ""
        vNomFil = ""
        vCodCgcCpfFil = ""
        vEndNom = ""
        vEndNum = ""
        vEndCpl = ""
        vEndBai = ""
        vEndCid = ""
        vEndUFE = ""
        vEndCEP = ""
        vNumTelEmp = ""
        vDocIES = ""
        vnItem = 0
        vValBasCalIcms = 0
        vValProIcms = 0
        vValIcms = 0
        vValBasCalIpi = 0
        vValProIpi = 0
        vValIpi = 0

        vInstrucao = ""
        vInstrucao = vInstrucao & "SELECT "
        vInstrucao = vInstrucao & "   A.* "
        vInstrucao = vInstrucao & "FROM "
        vInstrucao = vInstrucao & "   SysEmpresa A "
        vInstrucao = vInstrucao & "WHERE "
        ' The company row is chosen by the global gnSeqEmp, not by the order, so the order is
        ' assumed to belong to the current company.
        vInstrucao = vInstrucao & "   A.SeqReg = " & Str(gnSeqEmp) & " "
        If gSubOpenDynaset(ConnA1, vInstrucao, OraDynasetEmp) Then
            If OraDynasetEmp.Read() Then
                ' vNomFil receives the company's EndUFE column in upper case and is printed as the
                ' last part of the address line.
                vCodCgcCpfFil = gFunFormataCGCCPF(gFunMostra(OraDynasetEmp, "DocCGC", ""))
                vNomFil = UCase(gFunMostra(OraDynasetEmp, "EndUFE", ""))
                vEndCid = gFunMostra(OraDynasetEmp, "EndCid", "")
                vRazSoc = gFunMostra(OraDynasetEmp, "RazSoc", "")
                vEndNom = gFunMostra(OraDynasetEmp, "EndNom", "")
                vEndNum = gFunMostra(OraDynasetEmp, "EndNum", "")
                vEndCpl = gFunMostra(OraDynasetEmp, "EndCpl", "")
                vEndBai = gFunMostra(OraDynasetEmp, "EndBai", "")
                vEndCEP = gFunMostra(OraDynasetEmp, "EndCEP", "")
                ' gFunRetornaNumero is applied to the phone, and DocIES is trimmed.
                vNumTelEmp = gFunRetornaNumero(gFunMostra(OraDynasetEmp, "NumTelEmp", ""))
                vDocIES = Trim(gFunMostra(OraDynasetEmp, "DocIES", ""))
            Else
                OraDynasetEmp.Close()
                ConnA1.Close()
                gFunImprimeNFCe = False
                vMSGErro = "Empresa emitente não cadastrada"
                Exit Function
            End If
            OraDynasetEmp.Close()
        Else
            ConnA1.Close()
            gFunImprimeNFCe = False
            vMSGErro = "Erro ao abrir a tabela SysEmpresa"
            Exit Function
        End If

        Dim vSerieNF As String
        Dim vCodCupFis As String
        Dim vChaveAcesso As String
        Dim vQRCodeXML As String
        Dim vCodCgcCpf As String

        Dim vDatHorEmiNF As Date

        Dim vnProt As String
        Dim vdhRecbto As Date
        Dim vVlrDesc As Decimal
        Dim vVlrFrete As Decimal
        Dim vVlrSeguro As Decimal
        Dim vVlrOutro As Decimal
        Dim vVlrTotal As Decimal
        Dim vFlaCPFNFe As Integer

        vCodCupFis = ""
        vChaveAcesso = ""
        vQRCodeXML = ""
        vSerieNF = ""
        vnProt = ""
        vCodCgcCpf = ""

        vInstrucao = ""
        vInstrucao = vInstrucao & "SELECT "
        vInstrucao = vInstrucao & "   A.ChaveAcesso, "
        vInstrucao = vInstrucao & "   A.QRCode, "
        vInstrucao = vInstrucao & "   A.CodCupFis, "
        vInstrucao = vInstrucao & "   A.cNF, "
        vInstrucao = vInstrucao & "   A.CodSerieNF, "
        ' NatOperacao and FlaCPFNFe are SQL literals, so every row returns 'VENDA' and 1 for them.
        vInstrucao = vInstrucao & "   'VENDA' AS NatOperacao, "
        vInstrucao = vInstrucao & "   A.dhEmi, "
        vInstrucao = vInstrucao & "   A.dhSaiEnt, "
        vInstrucao = vInstrucao & "   1 AS FlaCPFNFe, "
        vInstrucao = vInstrucao & "   C.CodCgcCpf, "
        vInstrucao = vInstrucao & "   C.NomCli, "
        vInstrucao = vInstrucao & "   A.nRec, "
        vInstrucao = vInstrucao & "   A.tMed, "
        vInstrucao = vInstrucao & "   A.idLote, "
        vInstrucao = vInstrucao & "   A.VersaoXML, "
        vInstrucao = vInstrucao & "   A.vnProt, "
        vInstrucao = vInstrucao & "   A.dhRecbto, "
        vInstrucao = vInstrucao & "   A.VlrDesc, "
        vInstrucao = vInstrucao & "   A.VlrFrete, "
        vInstrucao = vInstrucao & "   A.VlrSeguro, "
        vInstrucao = vInstrucao & "   A.VlrOutro, "
        vInstrucao = vInstrucao & "   A.VlrTotal "
        vInstrucao = vInstrucao & "FROM "
        vInstrucao = vInstrucao & "   StMovPedVenda A "
        vInstrucao = vInstrucao & "   LEFT JOIN StCliente C "
        vInstrucao = vInstrucao & "       ON C.SeqReg = A.SeqCli  "
        vInstrucao = vInstrucao & "WHERE "
        ' If no order matches this SeqReg, the header variables keep their initial values: empty
        ' strings, zero amounts, and Date.MinValue for the emission date. Printing still goes
        ' ahead with these blanks.
        vInstrucao = vInstrucao & "   A.SeqReg = " & Trim(vSeqRegPed) & " "
        If gSubOpenDynaset(ConnA1, vInstrucao, OraDynasetPed) Then
            If OraDynasetPed.Read() Then
                vChaveAcesso = gFunMostra(OraDynasetPed, "ChaveAcesso", "")
                vQRCodeXML = gFunMostra(OraDynasetPed, "QRCode", "")
                vSerieNF = gFunMostra(OraDynasetPed, "CodSerieNF", "")
                vCodCupFis = gFunMostra(OraDynasetPed, "CodCupFis", "")
                ' gFunMostra receives a default for each column; Now is the default for both
                ' dates.
                vDatHorEmiNF = gFunMostra(OraDynasetPed, "dhEmi", Now)
                vFlaCPFNFe = gFunMostra(OraDynasetPed, "FlaCPFNFe", 0)
                vCodCgcCpf = gFunMostra(OraDynasetPed, "CodCgcCpf", "")
                vnProt = gFunMostra(OraDynasetPed, "vnProt", "")
                vdhRecbto = gFunMostra(OraDynasetPed, "dhRecbto", Now)
                vVlrDesc = gFunMostra(OraDynasetPed, "VlrDesc", 0)
                vVlrFrete = gFunMostra(OraDynasetPed, "VlrFrete", 0)
                vVlrSeguro = gFunMostra(OraDynasetPed, "VlrSeguro", 0)
                vVlrOutro = gFunMostra(OraDynasetPed, "VlrOutro", 0)
                vVlrTotal = gFunMostra(OraDynasetPed, "VlrTotal", 0)
            End If
            OraDynasetPed.Close()
        End If

        ' PrtPort holds either a printer device name or a port or share path, depending on
        ' ModImpressora.
        Dim vPortaImp As String = gFunPegaRegistro("PrtPort", "", 1)

        Dim vPrintDoc As String
        ' ModImpressora 3, the default, selects printing through the VB6-compatible Windows
        ' printer. Any other value sends raw output, to a "\\" share path or to a serial port.
        ModImpressora = Val(gFunPegaRegistro("ModImpressora", "3", 1))

        Dim CImp As Object

        vPrintDoc = ""

        ' vFlaDirect is a shared flag set before Inicia, recording whether output goes straight to
        ' a share path.
        If ModImpressora = 3 Then
            vFlaDirect = False
            CImp = New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
            CImp.DocumentName = vChaveAcesso
            ' Without a PrtPort value, or when no installed printer's DeviceName matches it
            ' (compared case-insensitively), the new Printer object created above is used.
            If vPortaImp <> "" Then
                For vIndImp As Integer = 0 To Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printers.Count - 1
                    Dim vImpressora As String = ""
                    Try
                        ' A printer whose DeviceName cannot be read is skipped instead of stopping
                        ' the search.
                        vImpressora = Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printers(vIndImp).DeviceName
                    Catch ex As Exception
                        vImpressora = ""
                    End Try
                    If UCase(vImpressora) = UCase(vPortaImp) Then
                        CImp = Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printers(vIndImp)
                        Exit For
                    End If
                Next
            End If
        Else
            ' A path that starts with "\\" is treated as a network share. In that branch CImp is
            ' not assigned here before being passed to Inicia.
            If Mid(vPortaImp, 1, 2) = "\\" Then
                vFlaDirect = True
            Else
                vFlaDirect = False
                ' Any other PrtPort value gets a new SerialPort, and PrtPort is passed to Inicia
                ' as its port.
                CImp = New IO.Ports.SerialPort
            End If
        End If

        ' Inicia must come before any formatting or text call, and Finaliza after the last one,
        ' because every helper writes through the same CImp.
        Call Inicia(CImp, vPortaImp)

        Call Alinha(CImp, "C")
        Call Condensado(CImp, True)

        Call ImprimeTexto(CImp, vRazSoc)
        Call ImprimeTexto(CImp, "CNPJ:" & vCodCgcCpfFil)
        Call ImprimeTexto(CImp, Trim(vEndNom & " " & vEndNum & " " & vEndCpl))
        Call ImprimeTexto(CImp, Trim(vEndBai) & "-" & Trim(vEndCid) & "-" & vNomFil)
        Call ImprimeTexto(CImp, "Documento Auxiliar Nota Fiscal de Consumidor Eletronica")

        Call ImprimeSeparador(CImp)

        Call Alinha(CImp, "C")
        Call Bold(CImp, True)

        Dim vSeparadorItemLinha As String
        ' The column header is 57 characters wide, matching the item lines: 9+1+21+1+3+1+2+1+8+1+9
        ' = 57.
        vSeparadorItemLinha = "Codigo    Descricao             QTD UN  Vl Unit  Vl Total"

        Call ImprimeTexto(CImp, vSeparadorItemLinha)
        Call Bold(CImp, False)

        vInstrucao = ""
        vInstrucao = vInstrucao & "SELECT  "
        vInstrucao = vInstrucao & "    ITE.CodMat AS CodMat, "
        vInstrucao = vInstrucao & "    PRO.CodInt AS CodInt, "
        vInstrucao = vInstrucao & "    PRO.CodEAN,  "
        vInstrucao = vInstrucao & "    PRO.Descricao  AS Descricao, "
        vInstrucao = vInstrucao & "    COALESCE(CLA.CodClasExt, '')  AS CodClasExt, "
        vInstrucao = vInstrucao & "    COALESCE(CLA.CEST ,'') AS CEST, "
        vInstrucao = vInstrucao & "    PRO.SitTrib AS SitTrib, "
        vInstrucao = vInstrucao & "    PRO.UN AS UN,  "
        vInstrucao = vInstrucao & "    PRO.CodEANun,  "
        vInstrucao = vInstrucao & "    ITE.Qtde,  "
        ' The unit price is computed in SQL as line total divided by quantity. Zero quantities are
        ' excluded further down in the WHERE clause.
        vInstrucao = vInstrucao & "    ITE.VlrTotal / ITE.Qtde AS VlrUnit, "
        vInstrucao = vInstrucao & "    ITE.VlrTotal, "
        vInstrucao = vInstrucao & "    CLA.IndIBPT_NAC, "
        vInstrucao = vInstrucao & "    CLA.IndIBPT_IMP, "
        vInstrucao = vInstrucao & "    CLA.IndIBPT_EST "
        vInstrucao = vInstrucao & " FROM  "
        vInstrucao = vInstrucao & "   StMovPedVenda PED "
        vInstrucao = vInstrucao & "   LEFT JOIN StMovItemPed ITE "
        vInstrucao = vInstrucao & "      ON ITE.TipMov = 'VEND' AND "
        vInstrucao = vInstrucao & "         ITE.SeqEmp = PED.SeqEmp AND "
        vInstrucao = vInstrucao & "         ITE.CodLoj = PED.CodLoj AND "
        vInstrucao = vInstrucao & "         ITE.CodMov = PED.CodMov "
        vInstrucao = vInstrucao & "   LEFT JOIN StCadPro PRO "
        vInstrucao = vInstrucao & "      ON PRO.CodPrd = ITE.CodMat  "
        vInstrucao = vInstrucao & "   LEFT JOIN SysClasFiscal CLA "
        vInstrucao = vInstrucao & "      ON CLA.CodClas = PRO.ClasFis "
        vInstrucao = vInstrucao & " WHERE  "
        ' Items without a fiscal class, and items with a quantity of zero or less, are neither
        ' printed nor counted in the totals.
        vInstrucao = vInstrucao & "   COALESCE(PRO.ClasFis,'') <> '' AND "
        vInstrucao = vInstrucao & "   ITE.QTDE > 0 AND "
        vInstrucao = vInstrucao & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " "

        Dim vTotVlrTot As Decimal
        Dim vTotProd As Decimal

        vTotVlrTot = 0
        vTotProd = 0

        If gSubOpenDynaset(ConnA1, vInstrucao, OraDynasetPed) Then
            Do While OraDynasetPed.Read()

                Dim vValorLinha As Decimal
                Dim vTotalProduto As Decimal
                Dim vQtdeItem As Decimal

                ' vTotalProduto holds the unit price despite its name, and vValorLinha holds the
                ' line total.
                vValorLinha = gFunMostra(OraDynasetPed, "VlrTotal", 0)
                vTotalProduto = gFunMostra(OraDynasetPed, "VlrUnit", 0)
                vQtdeItem = gFunMostra(OraDynasetPed, "Qtde", 0)

                If gParValorFixoOutros > 1 Then
                    Dim vVlrAjuVFixPro As Decimal
                    vVlrAjuVFixPro = 0
                    vVlrAjuVFixPro = vQtdeItem * vTotalProduto * (vVlrOutro / vVlrTotal)
                    vVlrAjuVFixPro = vVlrAjuVFixPro + vValorLinha
                    vVlrAjuVFixPro = Math.Round(vVlrAjuVFixPro / vQtdeItem, 2)
                    vTotalProduto = vVlrAjuVFixPro
                    vValorLinha = vTotalProduto * vQtdeItem
                End If


                ' Each field is cut or padded to a fixed width. Text is left-aligned (Tipo 1) and
                ' numbers are right-aligned (Tipo 0), so the columns line up under the header.
                vSeparadorItemLinha = ""
                vSeparadorItemLinha = vSeparadorItemLinha & gFunFormataCampoImp(gFunMostra(OraDynasetPed, "CodInt", ""), 9, 1) & " "
                vSeparadorItemLinha = vSeparadorItemLinha & gFunFormataCampoImp(gFunMostra(OraDynasetPed, "Descricao", ""), 21, 1) & " "
                vSeparadorItemLinha = vSeparadorItemLinha & gFunFormataCampoImp(gFunMostra(OraDynasetPed, "Qtde", 0), 3, 0) & " "
                vSeparadorItemLinha = vSeparadorItemLinha & gFunFormataCampoImp(gFunMostra(OraDynasetPed, "UN", ""), 2, 1) & " "
                vSeparadorItemLinha = vSeparadorItemLinha & gFunFormataCampoImp(Format(vTotalProduto, "0.00"), 8, 0) & " "
                vSeparadorItemLinha = vSeparadorItemLinha & gFunFormataCampoImp(Format(vValorLinha, "0.00"), 9, 0)

                ' The running total uses the adjusted line values, so any spread "other" amount is
                ' already included in the subtotal.
                vTotVlrTot = vTotVlrTot + vValorLinha
                ' vTotProd adds raw quantities and is printed with format "0", so fractional
                ' quantities are shown rounded.
                vTotProd = vTotProd + gFunMostra(OraDynasetPed, "Qtde", 0)

                Call ImprimeTexto(CImp, vSeparadorItemLinha)

            Loop
            OraDynasetPed.Close()
        End If

        ' Summary lines use a 48-character label plus a 9-character value, matching the
        ' 57-character item width.
        vSeparadorItemLinha = gFunFormataCampoImp("Qtde Total de Itens", 48, 1) & gFunFormataCampoImp(Format(vTotProd, "0"), 9, 0)
        Call ImprimeTexto(CImp, vSeparadorItemLinha)

        ' The subtotal and adjustment lines appear only when at least one of discount, freight,
        ' insurance or other is nonzero. Otherwise the item sum is printed directly as the total.
        If vVlrDesc <> 0 Or vVlrFrete <> 0 Or vVlrSeguro <> 0 Or vVlrOutro <> 0 Then

            vSeparadorItemLinha = gFunFormataCampoImp("Sub-Total R$", 48, 1) & gFunFormataCampoImp(Format(vTotVlrTot, "0.00"), 9, 0)
            Call ImprimeTexto(CImp, vSeparadorItemLinha)

            If vVlrDesc <> 0 Then
                vSeparadorItemLinha = gFunFormataCampoImp("Desconto R$", 48, 1) & gFunFormataCampoImp(Format(vVlrDesc, "0.00"), 9, 0)
                Call ImprimeTexto(CImp, vSeparadorItemLinha)
            End If

            If vVlrFrete <> 0 Then
                vSeparadorItemLinha = gFunFormataCampoImp("Frete R$", 48, 1) & gFunFormataCampoImp(Format(vVlrFrete, "0.00"), 9, 0)
                Call ImprimeTexto(CImp, vSeparadorItemLinha)
            End If

            If vVlrSeguro <> 0 Then
                vSeparadorItemLinha = gFunFormataCampoImp("Seguro R$", 48, 1) & gFunFormataCampoImp(Format(vVlrSeguro, "0.00"), 9, 0)
                Call ImprimeTexto(CImp, vSeparadorItemLinha)
            End If

            ' Only when gParValorFixoOutros is exactly 1 is "Outros" printed and added here. For
            ' any other value it is left out at this point, which for values above 1 matches its
            ' having already been spread into the item prices.
            If gParValorFixoOutros = 1 Then
                If vVlrOutro <> 0 Then
                    vSeparadorItemLinha = gFunFormataCampoImp("Outros R$", 48, 1) & gFunFormataCampoImp(Format(vVlrOutro, "0.00"), 9, 0)
                    Call ImprimeTexto(CImp, vSeparadorItemLinha)
                End If
                vTotVlrTot = vTotVlrTot - vVlrDesc + vVlrFrete + vVlrSeguro + vVlrOutro
            Else
                vTotVlrTot = vTotVlrTot - vVlrDesc + vVlrFrete + vVlrSeguro
            End If

            vSeparadorItemLinha = gFunFormataCampoImp("Valor Total R$", 48, 1) & gFunFormataCampoImp(Format(vTotVlrTot, "0.00"), 9, 0)
            Call ImprimeTexto(CImp, vSeparadorItemLinha)
        Else
            vSeparadorItemLinha = gFunFormataCampoImp("Valor Total R$", 48, 1) & gFunFormataCampoImp(Format(vTotVlrTot, "0.00"), 9, 0)
            Call ImprimeTexto(CImp, vSeparadorItemLinha)
        End If

        Call Bold(CImp, True)
        ' The amount to pay, and the single "Dinheiro" payment line below, both reuse the computed
        ' total, so the printed payment always equals the total.
        vSeparadorItemLinha = gFunFormataCampoImp("Valor a Pagar R$", 48, 1) & gFunFormataCampoImp(Format(vTotVlrTot, "0.00"), 9, 0)
        Call ImprimeTexto(CImp, vSeparadorItemLinha)

        Call Bold(CImp, False)
        ' The label and value widths here are 44+13 = 57, keeping the headings aligned with the
        ' 57-character body.
        vSeparadorItemLinha = gFunFormataCampoImp("FORMA PAGAMENTO", 44, 1) & gFunFormataCampoImp("VALOR PAGO R$", 13, 0)
        Call ImprimeTexto(CImp, vSeparadorItemLinha)

        vSeparadorItemLinha = gFunFormataCampoImp("Dinheiro", 48, 1) & gFunFormataCampoImp(Format(vTotVlrTot, "0.00"), 9, 0)
        Call ImprimeTexto(CImp, vSeparadorItemLinha)

        Call ImprimeTexto(CImp, "")


        Call Bold(CImp, True)

        Call Alinha(CImp, "C")
        Call ImprimeTexto(CImp, "Consulte pela Chave de Acesso em")
        Call Bold(CImp, False)

        Call ImprimeTexto(CImp, gURL_ConsultaNFCe)

        Dim vNumChave As String
        ' Splits the access key into eleven groups of four characters, which covers 44 characters.
        ' Mid returns an empty string past the end, so a shorter key leaves trailing empty groups
        ' separated by spaces.
        vNumChave = Mid(vChaveAcesso, 1, 4) & " " & Mid(vChaveAcesso, 5, 4) & " " & Mid(vChaveAcesso, 9, 4) & " " & Mid(vChaveAcesso, 13, 4) & " " & Mid(vChaveAcesso, 17, 4) & " " & Mid(vChaveAcesso, 21, 4) & " " & Mid(vChaveAcesso, 25, 4) & " " & Mid(vChaveAcesso, 29, 4) & " " & Mid(vChaveAcesso, 33, 4) & " " & Mid(vChaveAcesso, 37, 4) & " " & Mid(vChaveAcesso, 41, 4)
        Call ImprimeTexto(CImp, vNumChave)

        Call ImprimeTexto(CImp, "")


        Call Bold(CImp, True)
        ' FlaCPFNFe always comes back as 1 from the query, so in practice the choice depends on
        ' whether the customer has a document. More than 11 characters prints it as a CNPJ, 1 to
        ' 11 prints it as a CPF, and an empty or missing customer prints the zero CPF.
        If vFlaCPFNFe = 1 And vCodCgcCpf <> "" Then
            If Len(Trim(vCodCgcCpf)) > 11 Then
                Call ImprimeTexto(CImp, "CONSUMIDOR-CNPJ " & gFunFormataCGCCPF(vCodCgcCpf))
            ElseIf Len(Trim(vCodCgcCpf)) > 0 And Len(Trim(vCodCgcCpf)) <= 11 Then
                Call ImprimeTexto(CImp, "CONSUMIDOR-CPF " & gFunFormataCGCCPF(vCodCgcCpf))
            End If
        Else
            Call ImprimeTexto(CImp, "CONSUMIDOR-CPF " & "000.000.000-00")
        End If
        ' Emission and authorization dates are printed with "HH:mm.ss", taken from the order row
        ' or defaulted as described above.
        Call ImprimeTexto(CImp, "NFC-e no." & vCodCupFis & " Serie " & vSerieNF & " " & Format(vDatHorEmiNF, "dd/MM/yyyy HH:mm.ss"))
        Call ImprimeTexto(CImp, "Protocolo de autorizacao: " & vnProt)
        Call ImprimeTexto(CImp, "Data de autorizacao: " & Format(vdhRecbto, "dd/MM/yyyy HH:mm.ss"))
        Call Bold(CImp, False)

        ' The QR code is printed by ImpFiscal.ImprimeQRCode using the QRCode text stored on the
        ' order, not by the ImprimeQRCode method below.
        Call ImpFiscal.ImprimeQRCode(CImp, vQRCodeXML)

        Call ImprimeTexto(CImp, "")
        ' Blank lines feed the paper past the cutter before PaperCut.
        Call ImprimeTexto(CImp, "")
        Call ImprimeTexto(CImp, "")
        Call PaperCut(CImp, 0)

        Call Finaliza(CImp)

        ' The return value becomes True only after Finaliza has run. If the order row or the items
        ' are missing, the function still returns True after printing.
        gFunImprimeNFCe = True
        Finally
            ConnA1.Close()
        End Try

    End Function

    ''' <summary>
    ''' Fits a value into exactly Comp characters. Longer text is truncated first. Tipo 1 pads with
    ''' spaces on the right, Tipo 3 pads with zeros on the left, and any other Tipo pads with spaces
    ''' on the left. Examples: ("12.50", 8, 0) gives "   12.50", ("7", 3, 3) gives "007", and
    ''' ("ABCD", 2, 1) gives "AB".
    ''' </summary>
    Shared Function gFunFormataCampoImp(ByVal Valor As String, ByVal Comp As Integer, ByVal Tipo As Integer) As String

        gFunFormataCampoImp = IIf(VarType(Valor) = vbNull, "", Valor)
        ' Truncating before padding keeps the pad count Comp - Len at zero or more.
        If Len(gFunFormataCampoImp) > Comp Then
            gFunFormataCampoImp = Mid(gFunFormataCampoImp, 1, Comp)
        End If
        If Tipo = 1 Then
            gFunFormataCampoImp = gFunFormataCampoImp & Space(Comp - Len(gFunFormataCampoImp))
        ElseIf Tipo = 3 Then
            gFunFormataCampoImp = New String("0"c, Comp - Len(gFunFormataCampoImp)) & gFunFormataCampoImp
        Else
            gFunFormataCampoImp = Space(Comp - Len(gFunFormataCampoImp)) & gFunFormataCampoImp
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Sends a QR code as a single raw string of ESC/POS GS ( k sequences, written once through
    ''' vFile.Write: select the model, set error correction, store the data, then print the stored
    ''' symbol.
    ''' </summary>
    Sub ImprimeQRCode(ByRef vFile As Object, ByVal vQRCode As String)

        ' The data is padded with spaces to 509 characters, so the store command's length stays
        ' the same for shorter payloads.
        vQRCode = vQRCode & New String(" "c, 509 - Len(vQRCode))
        ' The store command's length counts the data plus its three fixed parameter bytes. For 509
        ' characters, 512 gives pH = Int(512/256) = 2 and pL = 512 Mod 256 = 0, sent low byte
        ' first.
        Dim vQRtamanho As Integer = Len(vQRCode) + 3
        Dim qrpH1 As Integer = Int(vQRtamanho / 256)
        Dim qrpH2 As Integer = vQRtamanho Mod 256

        Dim vPrintQRCode As String

        vPrintQRCode = ""

        vPrintQRCode = vPrintQRCode & Chr(29) & "(k" & Chr(4) & Chr(0) & Chr(49) & Chr(65) & Chr(50) & Chr(0)
        vPrintQRCode = vPrintQRCode & ""
        vPrintQRCode = vPrintQRCode & Chr(29) & "(k" & Chr(3) & Chr(0) & Chr(49) & Chr(69) & Chr(49)
        ' The two length bytes are written low then high (qrpH2, then qrpH1), right after "(k" and
        ' before the data.
        vPrintQRCode = vPrintQRCode & Chr(29) & "(k" & Chr(qrpH2) & Chr(qrpH1) & Chr(49) & Chr(80) & Chr(48) & vQRCode
        vPrintQRCode = vPrintQRCode & Chr(29) & "(k" & Chr(3) & Chr(0) & Chr(49) & Chr(81) & Chr(48)
        ' A trailing line feed ends the QR code output.
        vPrintQRCode = vPrintQRCode & Chr(10)


        vFile.Write(vPrintQRCode)

    End Sub

End Class
