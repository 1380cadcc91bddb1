' Prints the SAT electronic fiscal coupon (CF-e) extract for one sales order on a receipt printer.
' PRT_ImprimeCFe first copies its connection arguments into the shared globals and opens the
' database. It then reads the company row and the SAT response fields stored on the order, and
' sends the extract through the ImpFiscal routines in a fixed order: company header, consumer,
' item rows, totals, notes, SAT number, timestamp, access key, barcode and QR code, then cut.
' Option Compare Text makes every string comparison in the file case-insensitive, so "sp" matches
' "SP".
Option Compare Text

Imports System.IO.Ports

Partial Public Class modEnvia

        ''' <summary>
        ''' Returns True only after the whole print sequence has run. Returns False, with vMsgErro
        ''' filled, when the connection fails, when no CFOP matches an item's CST, or when any
        ''' exception is raised. Because the function returns Boolean, the early Exit Function on a
        ''' connection failure returns False.
        ''' </summary>
        Public Function PRT_ImprimeCFe(vServer As String, vDataBase As String, vLogin As String, vSenha As String, vSeqRegPed As Integer, ByRef vMsgErro As String) As Boolean

            Dim vNomEmp = ""
            Dim vInsEmp = ""
            Dim vRazSoc = ""
            Dim vEndNom = ""
            Dim vEndNum = ""
            Dim vEndCpl = ""
            Dim vEndBai = ""
            Dim vEndCid = ""
            Dim vEndUFE = ""
            Dim vEndCEP = ""
            Dim vNumTelEmp = ""
            Dim vEndIES = ""
            Dim vDocCGC = ""
            Dim vDadAdi = ""

            Dim vCliCGC = ""
            Dim vCliNom = ""

            Dim vChaveNFECFE As String
            Dim vtimeStamp As String
            Dim vValorTotal As String
            Dim vCNPJValue As String
            Dim vAssinaturaQRCode As String

            Dim vValorTotalItens As Decimal = 0
            Dim vNumImpo_Item As Decimal = 0

            Dim vSQL As String
            Dim RdoSql As SqlClient.SqlDataReader = Nothing

            ' Overwrites the shared global login, server and database settings with this call's
            ' arguments, so they stay in effect after the function returns.
            gsUserId = vLogin
            gServerName = vServer
            gsSenhaUsuario = vSenha
            gDtabaseName = vDataBase

            gSubAbreDatabase()

            ' A second connection reserved for the CFOP lookup. That query runs while RdoSql is
            ' still reading item rows, and a SqlConnection without MARS allows only one open
            ' reader at a time.
            Dim SQLCnt As New SqlClient.SqlConnection

            Try
                SQLCnt = New SqlClient.SqlConnection(gConnectSys)
                SQLCnt.Open()
            Catch ex As Exception
                vMsgErro = ex.Message
                Exit Function
            End Try

            ' Builds the quantity format from the configured number of decimals. For example, a
            ' parameter of "3" gives "0.000". Zero or a non-numeric value gives "0".
            Dim vQtdCasaDecECF As Double = Val(gFunPegaParametro("gParQtdCasaDecECF", "0"))
            Dim vFormatQtdeNFe As String

            If vQtdCasaDecECF > 0 Then
                vFormatQtdeNFe = "0." & New String("0"c, vQtdCasaDecECF)
            Else
                vFormatQtdeNFe = "0"
            End If

            ' Selects the code printed in each item row: "0" prints StMovItemPed.CodMat, and any
            ' other value prints the product's CodInt.
            Dim vCodMatInt = gFunPegaParametro("gParCodMatInt", "0")

            ' Printed after "Fonte: IBPT" in the tax note, but only when that note appears.
            Dim vChaveIBPT As String = gFunPegaParametro("gParIBPT_chave", "")

            'Carrega os Dados da Empresa
            vSQL = "SELECT * FROM SysEmpresa WHERE SeqReg = " & Str(gnSeqEmp) & "  "

            ' Only the first matching company row is read. If no row is found, every company field
            ' stays empty and the header prints blank lines.
            If gSubOpenDynaset(gDbSys, vSQL, RdoSql) = True Then
                If RdoSql.Read() = True Then
                    vNomEmp = gFunMostra(RdoSql, "NomEmp", "")
                    vRazSoc = gFunMostra(RdoSql, "RazSoc", "")
                    vInsEmp = gFunMostra(RdoSql, "InsMun", "")
                    vEndNom = gFunMostra(RdoSql, "EndNom", "")
                    vEndNum = gFunMostra(RdoSql, "EndNum", "")
                    vEndCpl = gFunMostra(RdoSql, "EndCpl", "")
                    vEndBai = gFunMostra(RdoSql, "EndBai", "")
                    vEndCid = gFunMostra(RdoSql, "EndCid", "")
                    vEndUFE = gFunMostra(RdoSql, "EndUFE", "")
                    vEndCEP = gFunMostra(RdoSql, "EndCEP", "")
                    vEndIES = gFunMostra(RdoSql, "DocIES", "")
                    vDocCGC = gFunMostra(RdoSql, "DocCGC", "")
                    vEndUFE = gFunMostra(RdoSql, "EndUFE", "")
                    vNumTelEmp = gFunMostra(RdoSql, "NumTelEmp", "")
                    vDadAdi = gFunMostra(RdoSql, "DadAdiCFe", "")
                End If
                RdoSql.Close()
            End If
            ' Both stay empty if the order row is missing, so printing still goes ahead with a
            ' blank key and coupon number.
            Dim vChaveNFe As String = ""
            Dim vNumCupo As String = ""

            'Carrega os Dados do CFE
            vSQL = ""
            ' Reads the SAT response fields stored on the order, plus the client's document and
            ' name through a LEFT JOIN. An order without a client still returns a row, with those
            ' two fields empty.
            vSQL = vSQL & "SELECT "
            vSQL = vSQL & "   A.CodNF, "
            vSQL = vSQL & "   A.SAT_chaveConsulta, "
            vSQL = vSQL & "   A.SAT_timestamp, "
            vSQL = vSQL & "   A.SAT_valorTotalCFe, "
            vSQL = vSQL & "   A.SAT_CPFCNPJValue, "
            vSQL = vSQL & "   A.SAT_assinaturaQRCODE, "
            vSQL = vSQL & "   A.FlaCPFNFe, "
            vSQL = vSQL & "   C.CodCgcCpf, "
            vSQL = vSQL & "   C.NomCli "
            vSQL = vSQL & "FROM "
            vSQL = vSQL & "   StMovPedVenda A "
            vSQL = vSQL & "   LEFT JOIN StCliente C ON C.CodCli = A.COD_CLI "
            vSQL = vSQL & "   LEFT JOIN SysEmpresa E ON E.SeqReg = A.SeqEmp "
            vSQL = vSQL & "WHERE "
            vSQL = vSQL & "   A.SeqReg = " & Trim(Val(vSeqRegPed)) & " "

            If gSubOpenDynaset(gDbSys, vSQL, RdoSql) = True Then
                If RdoSql.Read() = True Then
                    vCliNom = gFunMostra(RdoSql, "NomCli", "")
                    vCliCGC = gFunMostra(RdoSql, "CodCgcCpf", "")
                    vChaveNFECFE = gFunMostra(RdoSql, "SAT_chaveConsulta", "")
                    ' Drops the first three characters of the stored consult key. The grouping,
                    ' barcode and SAT number below all work on this shortened key, which they
                    ' expect to be 44 characters long (11 groups of 4).
                    vChaveNFe = Mid(vChaveNFECFE, 4)
                    vtimeStamp = gFunMostra(RdoSql, "SAT_timestamp", "")
                    vValorTotal = gFunMostra(RdoSql, "SAT_valorTotalCFe", "")
                    vCNPJValue = gFunMostra(RdoSql, "SAT_CPFCNPJValue", "")
                    vAssinaturaQRCode = gFunMostra(RdoSql, "SAT_assinaturaQRCODE", "")
                    vNumCupo = gFunMostra(RdoSql, "CodNF", "")
                End If
                RdoSql.Close()
            End If

            Dim vChave = ""

            If UCase(Trim(vEndUFE)) = "SP" Then
                vChave = Mid(vEndIES, 1, 3) & "." & Mid(vEndIES, 4, 3) & "." & Mid(vEndIES, 7, 3) & "." & Mid(vEndIES, 10, 3)
            Else
                vChave = vEndIES
            End If

            Dim vCGC = gFunFormataCGCCPF(vDocCGC)
            Dim vMsg = ""
            Dim vNumFabSAT As String = Mid(vChaveNFe, 23, 9)

            ' The configured printer port or name. In mode 3, an empty value leaves the default
            ' VB6 printer in use.
            Dim vPortaImprimeuNFCe As String = gFunPegaRegistro_SAT("PrtPort", "", 1)
            Try

                ' Mode 3 prints through the Windows spooler using the VB6-compatible Printer
                ' object. In any other mode, a port starting with "\\" sets vFlaDirect and leaves
                ' vPrt as Nothing; any other port uses a new SerialPort.
                ImpFiscal.ModImpressora = Val(gFunPegaRegistro_SAT("ModImpressora", "3", 1))

                Dim vPrt
                Dim vNomPrt = ""

                If ImpFiscal.ModImpressora = 3 Then
                    ImpFiscal.vFlaDirect = False
                    vPrt = New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
                    ' Names the spool job after the full consult key.
                    vPrt.DocumentName = vChaveNFECFE
                    'Verifica Qual impressora foi definida para impressão de Nota Fiscal
                    If vPortaImprimeuNFCe <> "" Then
                        ' Matches the device name while ignoring case. If no installed printer
                        ' matches, vPrt stays as the new default Printer created above.
                        If Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printers.Count > 0 Then
                            For Each Prt In Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printers
                                If UCase(Prt.DeviceName) = UCase(vPortaImprimeuNFCe) Then
                                    vPrt = Prt
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Else
                    If Mid(vPortaImprimeuNFCe, 1, 2) = "\\" Then
                        ImpFiscal.vFlaDirect = True
                    Else
                        ImpFiscal.vFlaDirect = False
                        vPrt = New SerialPort
                    End If
                End If

                ' Every ImpFiscal call below receives the same vPrt. Inicia runs before any
                ' output, and Finaliza runs only after the paper cut.
                ImpFiscal.Inicia(vPrt, vPortaImprimeuNFCe)
                ImpFiscal.Alinha(vPrt, "C")

                ImpFiscal.ImprimeLogo(vPrt)

                'Dados da Empresa
                ImpFiscal.Condensado(vPrt, True)

                ImpFiscal.ImprimeTexto(vPrt, vNomEmp)
                ImpFiscal.ImprimeTexto(vPrt, vRazSoc)
                ImpFiscal.ImprimeTexto(vPrt, Trim(vEndNom & " " & vEndNum & " " & vEndCpl))
                ImpFiscal.ImprimeTexto(vPrt, Trim(vEndBai & "-" & vEndCid & "/" & vEndUFE))

                ' IIf leaves out the " IM ..." part when the municipal registration is empty.
                vMsg = "CNPJ " & vCGC & " IE " & vChave & IIf(vInsEmp <> "", " IM " & vInsEmp, "")
                ImpFiscal.ImprimeTexto(vPrt, vMsg)
                ImpFiscal.Condensado(vPrt, False)

                ImpFiscal.ImprimeSeparador(vPrt)
                ImpFiscal.Bold(vPrt, True)

                ' The terminal number is fixed and always prints as "001".
                vMsg = "Extrato No." & vNumCupo & "-Terminal:" & Format(1, "000")
                ImpFiscal.ImprimeTexto(vPrt, vMsg)

                vMsg = "CUPOM FISCAL ELETRONICO - SAT"
                ImpFiscal.ImprimeTexto(vPrt, vMsg)
                ImpFiscal.Bold(vPrt, False)


                ImpFiscal.ImprimeSeparador(vPrt)
                ImpFiscal.Condensado(vPrt, True)
                ImpFiscal.Alinha(vPrt, "L")

                ' A document longer than 11 characters after trimming is treated as a CNPJ, and 1
                ' to 11 characters as a CPF. A value made only of spaces passes this check but
                ' trims to length 0, so no consumer line is printed at all.
                If vCliCGC <> "" Then
                    If Len(Trim(vCliCGC)) > 11 Then
                        vMsg = "CNPJ do Consumidor: " & gFunFormataCGCCPF(vCliCGC)
                        ImpFiscal.ImprimeTexto(vPrt, vMsg)
                        ' The name is printed only when it has more than two characters after
                        ' trimming.
                        If Trim(vCliNom) <> "" And Len(Trim(vCliNom)) > 2 Then
                            vMsg = "Razao Social: " & UCase(vCliNom)
                            ImpFiscal.ImprimeTexto(vPrt, vMsg)
                        End If
                    ElseIf Len(Trim(vCliCGC)) > 0 And Len(Trim(vCliCGC)) <= 11 Then
                        vMsg = "CPF do Consumidor: " & gFunFormataCGCCPF(vCliCGC)
                        ImpFiscal.ImprimeTexto(vPrt, vMsg)
                        If Trim(vCliNom) <> "" And Len(Trim(vCliNom)) > 2 Then
                            vMsg = "Nome: " & UCase(vCliNom)
                            ImpFiscal.ImprimeTexto(vPrt, vMsg)
                        End If
                    End If

                Else
                    vMsg = "CONSUMIDOR NÃO IDENTIFICADO"
                    ImpFiscal.ImprimeTexto(vPrt, vMsg)
                End If
                ImpFiscal.Condensado(vPrt, False)
                ImpFiscal.ImprimeSeparador(vPrt)

                'Itens da Nota 
                ImpFiscal.Alinha(vPrt, "L")
                ImpFiscal.Condensado(vPrt, True)

                ' These two header lines label the item row columns built in the loop below.
                vMsg = " # COD    DESCRICAO               QTD UN VALOR ST ALIQ   VALOR"
                ImpFiscal.ImprimeTexto(vPrt, vMsg)

                vMsg = "                                         UNIT R$         ITEM R$"
                ImpFiscal.ImprimeTexto(vPrt, vMsg)


                ImpFiscal.ImprimeSeparador(vPrt)
                ImpFiscal.Condensado(vPrt, True)

                Dim vVlrTotalItem As Decimal = 0
                Dim vTotalImposto_Estadual As Decimal = 0
                Dim vTotalImposto_Federal As Decimal = 0

                ' Selects the sale items for the order. Items whose product has no fiscal class,
                ' and items whose quantity is zero or negative, are excluded. The unit value is
                ' computed in SQL as total divided by quantity.
                vSQL = ""
                vSQL = vSQL & "SELECT  "
                vSQL = vSQL & "    ITE.SeqReg, "
                vSQL = vSQL & "    ITE.CodMat AS CodMat, "
                vSQL = vSQL & "    PRO.CodInt AS CodInt, "
                vSQL = vSQL & "    PRO.CodEAN,  "
                vSQL = vSQL & "    PRO.Descricao  AS Descricao, "
                vSQL = vSQL & "    COALESCE(CLA.CodClasExt, '')  AS CodClasExt, "
                vSQL = vSQL & "    COALESCE(CLA.CEST ,'') AS CEST, "
                vSQL = vSQL & "    PRO.SitTrib AS SitTrib, "
                vSQL = vSQL & "    PRO.UN AS UN,  "
                vSQL = vSQL & "    PRO.CodEANun,  "
                vSQL = vSQL & "    ITE.Qtde,  "
                vSQL = vSQL & "    ITE.VlrTotal / ITE.Qtde AS VlrUnit, "
                vSQL = vSQL & "    ITE.VlrTotal, "
                vSQL = vSQL & "    CLA.IndIBPT_NAC, "
                vSQL = vSQL & "    CLA.IndIBPT_IMP, "
                vSQL = vSQL & "    CLA.IndIBPT_EST, "
                vSQL = vSQL & "    CLA.AliPIS AS AliPIS_ClaFis, "
                vSQL = vSQL & "    CLA.AliCofins AS AliCofins_ClaFis, "
                vSQL = vSQL & "    EMP.AliPIS, "
                vSQL = vSQL & "    EMP.AliCofins "
                vSQL = vSQL & " FROM  "
                vSQL = vSQL & "   StMovPedVenda PED "
                vSQL = vSQL & "   LEFT JOIN StMovItemPed ITE "
                vSQL = vSQL & "      ON ITE.TipMov = 'VEND' AND "
                vSQL = vSQL & "         ITE.SeqEmp = PED.SeqEmp AND "
                vSQL = vSQL & "         ITE.CodLoj = PED.CodLoj AND "
                vSQL = vSQL & "         ITE.CodMov = PED.CodMov "
                vSQL = vSQL & "   LEFT JOIN StCadPro PRO "
                vSQL = vSQL & "      ON PRO.CodPrd = ITE.CodMat  "
                vSQL = vSQL & "   LEFT JOIN SysClasFiscal CLA "
                vSQL = vSQL & "      ON CLA.CodClas = PRO.ClasFis "
                vSQL = vSQL & "   LEFT JOIN SysEmpresa EMP "
                vSQL = vSQL & "      ON EMP.SeqReg = PED.SeqEmp "
                vSQL = vSQL & " WHERE  "
                vSQL = vSQL & "   PED.SeqReg = " & Trim(Val(vSeqRegPed)) & " AND "
                vSQL = vSQL & "   COALESCE(PRO.ClasFis,'') <> '' AND "
                vSQL = vSQL & "   ITE.QTDE > 0 "

                If gSubOpenDynaset(gDbSys, vSQL, RdoSql) = True Then
                    ' Numbers only the rows that are actually printed, starting at 1.
                    Dim vNumItem = 1
                    While RdoSql.Read() = True
                        Dim RdoCFOP As SqlClient.SqlDataReader = Nothing

                        ' The first character of the product's tax situation gives its origin.
                        ' That digit picks the national or imported IBPT rate below, and an empty
                        ' value is treated as "0" (national).
                        Dim vSitTrib_PDV As String = Mid(gFunMostra(RdoSql, "SitTrib", ""), 1, 1)
                        Dim vSitTrib As String = gFunMostra(RdoSql, "SitTrib", "")
                        Dim vCodCFOP As String = ""
                        Dim vAliICMS As Decimal = 0
                        Dim vVlrTotal As Decimal = gFunMostra(RdoSql, "VlrTotal", 0)
                        Dim vValorImposto_Estadual As Decimal = 0
                        Dim vValorImposto_Federal As Decimal = 0

                        vSitTrib = mFunVerificaCST_CSSOSN(vSitTrib)

                        If vSitTrib_PDV = "" Then
                            vSitTrib_PDV = "0"
                        End If

                        'Rotina para Pegar o CFOP
                        vSQL = ""
                        vSQL = vSQL & "SELECT "
                        vSQL = vSQL & "   A.CodCfo, "
                        vSQL = vSQL & "   A.AliICMS, "
                        vSQL = vSQL & "   A.AliCofins, "
                        vSQL = vSQL & "   A.AliPIS, "
                        vSQL = vSQL & "   A.AliICMSCreSN "
                        vSQL = vSQL & "FROM "
                        vSQL = vSQL & "   SysNatOperacao A "
                        vSQL = vSQL & "WHERE "
                        vSQL = vSQL & "   A.FlaECF = 1 AND "
                        ' CST "00" also accepts a nature of operation whose CST is empty. Any
                        ' other CST must match exactly. Doubling the quotes keeps the value inside
                        ' the SQL literal, and only the first ECF-flagged row is used.
                        If vSitTrib = "00" Then
                            vSQL = vSQL & "   (COALESCE(A.CST,'') = '" & Replace(vSitTrib, "'", "''") & "' OR COALESCE(A.CST,'') = '') "
                        Else
                            vSQL = vSQL & "   A.CST = '" & Replace(vSitTrib, "'", "''") & "' "
                        End If

                        If gSubOpenDynaset(SQLCnt, vSQL, RdoCFOP) = True Then
                            If RdoCFOP.Read() = True Then
                                vCodCFOP = Mid(gFunMostra(RdoCFOP, "CodCfo", ""), 1, 4)
                                vAliICMS = gFunMostra(RdoCFOP, "AliICMS", 0)
                            Else
                                ' When no CFOP matches, the function closes both readers and both
                                ' connections, then returns False with the CST in the message. The
                                ' Finally block still runs; its IsClosed check skips the reader
                                ' that is already closed here.
                                PRT_ImprimeCFe = False
                                vMsgErro = "CFOP inexistente para a CST [" & vSitTrib & "] "
                                RdoCFOP.Close()
                                RdoSql.Close()
                                gDbSys.Close()
                                SQLCnt.Close()
                                Exit Function
                            End If
                            RdoCFOP.Close()
                        End If

                        'verifica se é produto Nacional ou Importado
                        If vSitTrib_PDV = "0" Or vSitTrib_PDV = "3" Or vSitTrib_PDV = "4" Or vSitTrib_PDV = "5" Or vSitTrib_PDV = "8" Then
                            vValorImposto_Federal = Math.Round((gFunMostra(RdoSql, "VlrTotal", 0) * gFunMostra(RdoSql, "IndIBPT_NAC", 0)) / 100, 2)
                            vTotalImposto_Federal += vValorImposto_Federal
                        Else
                            vValorImposto_Federal = Math.Round((gFunMostra(RdoSql, "VlrTotal", 0) * gFunMostra(RdoSql, "IndIBPT_IMP", 0)) / 100, 2)
                            vTotalImposto_Federal += vValorImposto_Federal
                        End If

                        ' The state share always uses IndIBPT_EST, whatever the origin, and is
                        ' rounded to two decimals for each item before being summed.
                        vValorImposto_Estadual = Math.Round((gFunMostra(RdoSql, "VlrTotal", 0) * gFunMostra(RdoSql, "IndIBPT_EST", 0)) / 100, 2)
                        vTotalImposto_Estadual += vValorImposto_Estadual

                        vVlrTotalItem += gFunMostra(RdoSql, "VlrTotal", 0)

                        vMsg = ""
                        ' Item row layout: a 3-wide number, a 6-wide code and a space, then the
                        ' description and quantity. Unit, unit value, ST flag with rate, and the
                        ' item total follow.
                        vMsg = vMsg & gFunFormataCampoImp(Trim(vNumItem), 3, ImpFiscal.cTipoImp.tpDireita)
                        If vCodMatInt = 0 Then
                            vMsg = vMsg & gFunFormataCampoImp(gFunRetHTML(gFunMostra(RdoSql, "CodMat", "")), 6, ImpFiscal.cTipoImp.tpDireita) & " "
                        Else
                            vMsg = vMsg & gFunFormataCampoImp(gFunRetHTML(gFunMostra(RdoSql, "CodInt", "")), 6, ImpFiscal.cTipoImp.tpDireita) & " "

                        End If

                        ' Both branches take the same width: 20 + 1 + 6 + 1 = 28 with decimals and
                        ' 23 + 1 + 3 + 1 = 28 without, so the later columns stay aligned.
                        If vQtdCasaDecECF > 0 Then
                            vMsg = vMsg & gFunFormataCampoImp(gFunMostra(RdoSql, "Descricao", ""), 20, ImpFiscal.cTipoImp.tpDireita) & " "
                            vMsg = vMsg & gFunFormataCampoImp(Format(gFunMostra(RdoSql, "Qtde", 0), vFormatQtdeNFe), 6, ImpFiscal.cTipoImp.tpEsquerda) & " "
                        Else
                            vMsg = vMsg & gFunFormataCampoImp(gFunMostra(RdoSql, "Descricao", ""), 23, ImpFiscal.cTipoImp.tpDireita) & " "
                            vMsg = vMsg & gFunFormataCampoImp(Format(gFunMostra(RdoSql, "Qtde", 0), "0"), 3, ImpFiscal.cTipoImp.tpEsquerda) & " "

                        End If
                        vMsg = vMsg & gFunFormataCampoImp(gFunMostra(RdoSql, "UN", ""), 2, ImpFiscal.cTipoImp.tpDireita)
                        vMsg = vMsg & gFunFormataCampoImp(Format(gFunMostra(RdoSql, "VlrUnit", 0), "0.00"), 7, ImpFiscal.cTipoImp.tpEsquerda)

                        ' CST 00, 20 and 90 and CSOSN 900 print "F" followed by the ICMS rate from
                        ' the nature of operation. Codes 40, 41, 102, 300 and 400 print "F" with a
                        ' blank rate, and 60 and 500 print "T" with a blank rate. Any other code
                        ' adds nothing, which makes that row shorter.
                        If vSitTrib = "00" Or vSitTrib = "20" Or vSitTrib = "90" Then
                            vMsg = vMsg & " F "
                            vMsg = vMsg & gFunFormataCampoImp(Format(vAliICMS, "0.00"), 5, ImpFiscal.cTipoImp.tpEsquerda) & " "
                        ElseIf vSitTrib = "40" Or vSitTrib = "41" Then
                            vMsg = vMsg & " F "
                            vMsg = vMsg & Space(5) & " "
                        ElseIf vSitTrib = "60" Or vSitTrib = "500" Then
                            vMsg = vMsg & " T "
                            vMsg = vMsg & Space(5) & " "
                        ElseIf vSitTrib = "102" Or vSitTrib = "300" Or vSitTrib = "400" Then
                            vMsg = vMsg & " F "
                            vMsg = vMsg & Space(5) & " "
                        ElseIf vSitTrib = "900" Then
                            vMsg = vMsg & " F "
                            vMsg = vMsg & gFunFormataCampoImp(Format(vAliICMS, "0.00"), 5, ImpFiscal.cTipoImp.tpEsquerda) & " "
                        End If

                        If vQtdCasaDecECF > 0 Then
                            vMsg = vMsg & gFunFormataCampoImp(Format(gFunMostra(RdoSql, "VlrTotal", 0), "0.00"), 8, ImpFiscal.cTipoImp.tpEsquerda)
                        Else
                            vMsg = vMsg & gFunFormataCampoImp(Format(gFunMostra(RdoSql, "VlrTotal", 0), "0.00"), 8, ImpFiscal.cTipoImp.tpEsquerda)
                        End If

                        ' This sum of the printed items' totals is what both the TOTAL and the
                        ' DINHEIRO lines show.
                        vValorTotalItens += gFunMostra(RdoSql, "VlrTotal", 0)

                        ImpFiscal.ImprimeTexto(vPrt, vMsg)

                        vNumItem = vNumItem + 1
                    End While

                    RdoSql.Close()
                End If

                ImpFiscal.Bold(vPrt, True)
                ImpFiscal.ImprimeSeparador(vPrt)
                ImpFiscal.Condensado(vPrt, True)

                ImpFiscal.Bold(vPrt, True)
                ' The label is 15 characters, followed by 41 spaces and an 8-wide amount, for 64
                ' characters in all.
                vMsg = "TOTAL        R$" & Space(41) & gFunFormataCampoImp(Format(vValorTotalItens, "0.00"), 8, ImpFiscal.cTipoImp.tpEsquerda)
                ImpFiscal.ImprimeTexto(vPrt, vMsg)
                vMsg = "DINHEIRO     R$" & Space(41) & gFunFormataCampoImp(Format(vValorTotalItens, "0.00"), 8, ImpFiscal.cTipoImp.tpEsquerda)
                ImpFiscal.ImprimeTexto(vPrt, vMsg)

                ImpFiscal.ImprimeSeparador(vPrt)
                ImpFiscal.Condensado(vPrt, True)
                ImpFiscal.Bold(vPrt, True)
                ImpFiscal.Alinha(vPrt, "C")
                ImpFiscal.ImprimeTexto(vPrt, "OBSERVACOES DO CONTRIBUINTE")
                ImpFiscal.Bold(vPrt, False)
                ImpFiscal.Alinha(vPrt, "L")

                ' The extra text is taken from the company's DadAdiCFe column.
                If vDadAdi <> "" Then
                    vMsg = vDadAdi
                    ImpFiscal.ImprimeTexto(vPrt, vMsg)
                End If

                ' The approximate tax note and its IBPT source line appear only when the federal
                ' or state sum is positive.
                If vTotalImposto_Federal > 0 Or vTotalImposto_Estadual > 0 Then

                    vMsg = "Trib aprox R$: " & Format(vTotalImposto_Federal, "#,##0.00") & " Federal e R$ " & Format(vTotalImposto_Estadual, "#,##0.00") & " Estadual "
                    ImpFiscal.ImprimeTexto(vPrt, vMsg)
                    vMsg = "Fonte: IBPT " & vChaveIBPT
                    ImpFiscal.ImprimeTexto(vPrt, vMsg)

                End If
                ImpFiscal.ImprimeSeparador(vPrt)

                ImpFiscal.Condensado(vPrt, False)
                ImpFiscal.Alinha(vPrt, "C")

                ImpFiscal.Bold(vPrt, True)
                vMsg = "SAT No. " & Mid(vNumFabSAT, 1, 3) & "." & Mid(vNumFabSAT, 4, 3) & "." & Mid(vNumFabSAT, 7, 3)
                ImpFiscal.ImprimeTexto(vPrt, vMsg)
                ImpFiscal.Bold(vPrt, False)

                ' Reads the timestamp by position: characters 7-8, 5-6 and 1-4 form the date, and
                ' 9-10, 11-12 and 13-14 form the time.
                vMsg = Mid(vtimeStamp, 7, 2) & "/" & Mid(vtimeStamp, 5, 2) & "/" & Mid(vtimeStamp, 1, 4) & " - " _
                         & Mid(vtimeStamp, 9, 2) & ":" & Mid(vtimeStamp, 11, 2) & ":" & Mid(vtimeStamp, 13, 2)
                ImpFiscal.ImprimeTexto(vPrt, vMsg)

                ' The QR payload joins the full consult key, timestamp, stored SAT total, CPF/CNPJ
                ' and signature with "|". All five come as stored on the order.
                Dim vMensagemQRCode = vChaveNFECFE & "|" & vtimeStamp & "|" & vValorTotal & "|" & vCNPJValue & "|" & vAssinaturaQRCode

                ' Prints the shortened key in 11 groups of four characters separated by spaces.
                ' Characters past position 44 are not printed.
                vMsg = Mid(vChaveNFe, 1, 4) & " " & Mid(vChaveNFe, 5, 4) & " " & Mid(vChaveNFe, 9, 4) & " " & Mid(vChaveNFe, 13, 4) & " " &
                       Mid(vChaveNFe, 17, 4) & " " & Mid(vChaveNFe, 21, 4) & " " & Mid(vChaveNFe, 25, 4) & " " & Mid(vChaveNFe, 29, 4) & " " &
                       Mid(vChaveNFe, 33, 4) & " " & Mid(vChaveNFe, 37, 4) & " " & Mid(vChaveNFe, 41, 4)
                ImpFiscal.Condensado(vPrt, True)
                ImpFiscal.ImprimeTexto(vPrt, vMsg)

                ImpFiscal.Condensado(vPrt, False)
                ' The barcode encodes the shortened key, while the QR code carries the full key
                ' inside its payload.
                ImpFiscal.ImprimeBarCode(vPrt, vChaveNFe)
                ImpFiscal.ImprimeQRCode(vPrt, vMensagemQRCode)

                ImpFiscal.ImprimeSeparador(vPrt)

                ImpFiscal.Alinha(vPrt, "L")
                ImpFiscal.Condensado(vPrt, True)
                vMsg = "SydeVik Sistemas"
                ImpFiscal.ImprimeTexto(vPrt, vMsg)
                vMsg = "www.sydevik.example"
                ImpFiscal.ImprimeTexto(vPrt, vMsg)

                ImpFiscal.PaperCut(vPrt, 0)

                ImpFiscal.Finaliza(vPrt)

                ' Set only after Finaliza returns, so a failure at any earlier print step leaves
                ' the result False.
                PRT_ImprimeCFe = True
            Catch ex As Exception
                ' Any exception from the printer calls or the item queries is reported with the
                ' "Erro Impressão:" prefix.
                Dim vErro As String
                vErro = "Erro Impressão:" & ex.Message
                vMsgErro = vErro
                PRT_ImprimeCFe = False
            Finally
                ' Closes the shared reader only if it is still open, for example after an
                ' exception in the middle of the item loop, and always closes the CFOP connection.
                If RdoSql IsNot Nothing AndAlso Not RdoSql.IsClosed Then
                    RdoSql.Close()
                End If
                SQLCnt.Close()
            End Try
        End Function

End Class
