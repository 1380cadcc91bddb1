' Writes the tax sub-elements of one NF-e item (returned-goods IPI, import tax II, PIS, COFINS and
' interstate ICMS for the destination state) into an XmlWriter that the caller has already placed
' inside the right parent element. Values come from the current row of a SqlDataReader, read
' through modDB.gFunMostra. Each Sub closes every element it opens, so the writer is back at the
' caller's level when the Sub returns. Amounts are built with Format "0.00" and then passed
' through gFunStrSubstitui with "," and "." so the XML text carries a dot as its decimal
' separator. The PIS and COFINS routines use the same branching on sentinel rate values, and they
' add the computed tax to running totals that the caller owns and passes ByRef.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Mime.MediaTypeNames
Imports System.Xml.XPath
Imports System.Web.HttpUtility
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml

Partial Public Class modEnvia

#Region "NFe - Receita - Versão 0.1 NT2013"

    ''' <summary>
    ''' Emits impostoDevol only for rows that carry IPI, and always declares a 100% return. The
    ''' amount comes either from the plain IPI value or from the IPI total column.
    ''' </summary>
    Sub gFunTransmiteNFE_impostoDevol(ByVal vTipNFe As String, _
                                        ByRef xmlNFe As System.Xml.XmlWriter, _
                                        ByRef rsQuery As SqlDataReader)

        ' A row with PerIPI = 0 and VlrIPI = 0 writes nothing at all, so the caller's XML has no
        ' impostoDevol element for that item.
        If (modDB.gFunMostra(rsQuery, "PerIPI", 0) > 0 Or modDB.gFunMostra(rsQuery, "VlrIPI", 0) <> 0) Then
            xmlNFe.WriteStartElement("impostoDevol")           'Nota Devolução
            xmlNFe.WriteStartElement("pDevol")
            ' The return percentage is fixed, so every emitted pDevol reads "100.00".
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(100, "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("IPI")
            xmlNFe.WriteStartElement("vIPIDevol")

            ' When there is no percentage but there is a value, VlrIPI is used as it stands. For
            ' example, PerIPI 0 and VlrIPI 12.5 give "12.50". Every other case, such as PerIPI 10,
            ' writes VlrTotalIPI rounded to 2 places.
            If modDB.gFunMostra(rsQuery, "PerIPI", 0) = 0 And modDB.gFunMostra(rsQuery, "VlrIPI", 0) <> 0 Then
                xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrIPI", 0), "0.00"), ",", "."))
            Else
                xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(modDB.gFunMostra(rsQuery, "VlrTotalIPI", 0), 2), "0.00"), ",", "."))
            End If

            ' These three closes end vIPIDevol, IPI and impostoDevol, in that order.
            xmlNFe.WriteEndElement()
            xmlNFe.WriteEndElement()
            xmlNFe.WriteEndElement()                             'Nota Devolução

        End If

    End Sub

    ''' <summary>
    ''' Writes the II group for an imported item. Only the base and the tax come from the row, while
    ''' customs expenses and IOF are always written as zero.
    ''' </summary>
    Sub gFunTransmiteNFE_nItem_II(ByRef xmlNFe As System.Xml.XmlWriter, _
                                  ByRef rsQuery As SqlDataReader)

        xmlNFe.WriteStartElement("II")
        xmlNFe.WriteStartElement("vBC")
        ' The base adds the freight column to the item total. For example, VlrTotal 1000 and
        ' VlrFreteIPI 50 give "1050.00".
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrTotal", 0) + modDB.gFunMostra(rsQuery, "VlrFreteIPI", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vDespAdu")
        xmlNFe.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vII")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrII", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vIOF")
        xmlNFe.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        ' Closes II, which returns the writer to the caller's element.
        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes the PIS group for one item. The rate can come from an item override (vAliPISItem),
    ''' from the classification (vAliPISClaFis) or from the general rate (vAliPIS). In these rates,
    ''' -1 means "not set", 0 and values from -4 to -9 map to non-taxed CSTs, and -98 and -49 map to
    ''' CST 98. Any computed tax is added to vVlrPIS.
    ''' </summary>
    Sub gFunTransmiteNFE_nItem_PIS(ByRef vAliPIS As Single, _
                                   ByRef vVlrPIS As Single, _
                                   ByRef vAliPISItem As Single, _
                                   ByRef vAliPISClaFis As Single, _
                                   ByRef vFlaVenda As Boolean, _
                                   ByRef vfinNFe As String, _
                                   ByRef vFlaSimples As Boolean, _
                                   ByRef vFlaPisCofins As Boolean, _
                                   ByRef xmlNFe As System.Xml.XmlWriter, _
                                   ByRef rsQuery As SqlDataReader)

        ' Holds the tax base, which is either VlrBasePIS or VlrTotal.
        Dim vVlrTotalPIS As Decimal

        xmlNFe.WriteStartElement("PIS")
        ' A rate is worked out only for sales or items with their own rate, and never when vfinNFe
        ' is "2". Every other case falls to the CST 07 block at the end.
        If ((vFlaVenda = True Or vAliPISItem <> -1)) And vfinNFe <> "2" Then   'Nota de devolução passo em branco, pois fica em tabela
            ' Because the parameter is ByRef, this override also changes the caller's
            ' classification rate variable, not just a local copy.
            If vAliPISItem <> -1 Then vAliPISClaFis = vAliPISItem
            ' This test runs before the rate tests. A Simples issuer with no item rate therefore
            ' gets CST 99 with zero quantities even if its classification rate is positive.
            If vFlaSimples = True And vAliPISItem = -1 Then
                xmlNFe.WriteStartElement("PISOutr")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("99")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("qBCProd")
                xmlNFe.WriteString("0.0000")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vAliqProd")
                xmlNFe.WriteString("0.0000")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vPIS")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            ElseIf vAliPISClaFis = 0 Then
                ' A zero rate, whether it came from the classification or from an item override of
                ' 0, is written as non-taxed CST 07.
                xmlNFe.WriteStartElement("PISNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("07")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            ElseIf vAliPISClaFis = -4 Or vAliPISClaFis = -5 Or vAliPISClaFis = -6 Or vAliPISClaFis = -7 Or vAliPISClaFis = -8 Or vAliPISClaFis = -9 Then
                ' Here the negative code itself carries the CST number.
                xmlNFe.WriteStartElement("PISNT")
                xmlNFe.WriteStartElement("CST")

                ' Negating the sentinel gives the CST. For example, -6 becomes 6, and Format "00"
                ' turns it into "06".
                xmlNFe.WriteString(Format(-vAliPISClaFis, "00"))

                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            ElseIf vAliPISClaFis = -98 Or vAliPISClaFis = -49 Then
                ' Both -98 and -49 produce the same CST 98 block, with the base, rate and value
                ' all set to zero.
                xmlNFe.WriteStartElement("PISOutr")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("98")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vBC")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("pPIS")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vPIS")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            Else
                ' The tax is computed only when the PIS/COFINS flag is set and some rate is
                ' nonzero. Otherwise the item is written as CST 07.
                If vFlaPisCofins = True And (vAliPIS <> 0 Or vAliPISClaFis > 0) Then
                    vVlrTotalPIS = New Decimal
                    ' When VlrBasePIS is a database null (VarType gives vbNull for DBNull), the
                    ' item total is used as the base instead.
                    If VarType(rsQuery.Item("VlrBasePIS")) = vbNull Then
                        vVlrTotalPIS = modDB.gFunMostra(rsQuery, "VlrTotal", 0)
                    Else
                        vVlrTotalPIS = modDB.gFunMostra(rsQuery, "VlrBasePIS", 0)
                    End If
                    xmlNFe.WriteStartElement("PISAliq")
                    xmlNFe.WriteStartElement("CST")
                    xmlNFe.WriteString("01")
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteStartElement("vBC")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotalPIS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()

                    ' A classification of -1 means the item has no rate of its own, so the general
                    ' rate vAliPIS is used.
                    If vAliPISClaFis = -1 Then
                        Dim vVlrTotalCalcPIS As Decimal
                        ' For example, a base of 1000 at vAliPIS 1.65 gives 1000 × 1.65 / 100 =
                        ' 16.50.
                        vVlrTotalCalcPIS = Math.Round(vVlrTotalPIS * CDec(vAliPIS) / 100, 2)
                        xmlNFe.WriteStartElement("pPIS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vAliPIS, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("vPIS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotalCalcPIS, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        ' Closes PISAliq. The enclosing PIS element is closed after the If block.
                        xmlNFe.WriteEndElement()
                        ' The Decimal result is added to the caller's Single total, so the total
                        ' is kept at Single precision.
                        vVlrPIS = vVlrPIS + vVlrTotalCalcPIS
                    Else
                        Dim vVlrTotalCalcPIS As Decimal
                        ' The classification rate is applied directly. For example, a base of 200
                        ' at 7.6 gives 15.20.
                        vVlrTotalCalcPIS = Math.Round(vVlrTotalPIS * vAliPISClaFis / 100, 2)
                        xmlNFe.WriteStartElement("pPIS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vAliPISClaFis, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("vPIS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotalCalcPIS, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteEndElement()
                        vVlrPIS = vVlrPIS + vVlrTotalCalcPIS
                    End If
                Else
                    ' Reached when the flag is off or every rate is zero. The output is non-taxed
                    ' CST 07.
                    xmlNFe.WriteStartElement("PISNT")
                    xmlNFe.WriteStartElement("CST")
                    xmlNFe.WriteString("07")
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                End If
            End If
        Else
            ' Covers returns (vfinNFe "2") and non-sale items that have no item rate.
            xmlNFe.WriteStartElement("PISNT")
            xmlNFe.WriteStartElement("CST")
            xmlNFe.WriteString("07")
            xmlNFe.WriteEndElement()
            xmlNFe.WriteEndElement()
        End If
        ' Closes PIS on every path, so the caller always gets one PIS element per call.
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Mirrors the PIS routine step for step for COFINS. It uses the same sentinels and order of
    ''' tests, reads VlrBaseCOFINS instead of VlrBasePIS, and adds the result to vVlrCOFINS.
    ''' </summary>
    Sub gFunTransmiteNFE_nItem_COFINS(ByRef vAliCOFINS As Single, _
                                      ByRef vVlrCOFINS As Single, _
                                      ByRef vAliCOFINSItem As Single, _
                                      ByRef vAliCOFINSClaFis As Single, _
                                      ByRef vFlaVenda As Boolean, _
                                      ByRef vfinNFe As String, _
                                      ByRef vFlaSimples As Boolean, _
                                      ByRef vFlaPisCofins As Boolean, _
                                      ByRef xmlNFe As System.Xml.XmlWriter, _
                                      ByRef rsQuery As SqlDataReader)
        Dim vVlrTotalCOFINS As Decimal

        xmlNFe.WriteStartElement("COFINS")

        ' This uses the same gate as PIS: a sale or an item override is needed, and vfinNFe must
        ' not be "2".
        If ((vFlaVenda = True Or vAliCOFINSItem <> -1)) And vfinNFe <> "2" Then    'Nota de devolução passo em branco, pois fica em tabela
            ' This overwrites the caller's classification rate, just as the PIS routine does.
            If vAliCOFINSItem <> -1 Then vAliCOFINSClaFis = vAliCOFINSItem
            ' Simples issuers without an item rate get CST 99 before any rate is checked.
            If vFlaSimples = True And vAliCOFINSItem = -1 Then
                xmlNFe.WriteStartElement("COFINSOutr")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("99")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("qBCProd")
                xmlNFe.WriteString("0.0000")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vAliqProd")
                xmlNFe.WriteString("0.0000")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vCOFINS")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            ElseIf (vAliCOFINSClaFis = 0) Then
                xmlNFe.WriteStartElement("COFINSNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("07")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            ElseIf (vAliCOFINSClaFis = -4 Or vAliCOFINSClaFis = -5 Or vAliCOFINSClaFis = -6 Or vAliCOFINSClaFis = -7 Or vAliCOFINSClaFis = -8 Or vAliCOFINSClaFis = -9) Then
                xmlNFe.WriteStartElement("COFINSNT")
                xmlNFe.WriteStartElement("CST")
                ' As with PIS, -4 to -9 become CST "04" to "09".
                xmlNFe.WriteString(Format(-vAliCOFINSClaFis, "00"))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            ElseIf (vAliCOFINSClaFis = -98 Or vAliCOFINSClaFis = -49) Then
                ' Both -98 and -49 give CST 98 with all amounts set to zero.
                xmlNFe.WriteStartElement("COFINSOutr")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("98")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vBC")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("pCOFINS")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vCOFINS")
                xmlNFe.WriteString("0.00")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()

            Else
                If vFlaPisCofins = True And (vAliCOFINS <> 0 Or vAliCOFINSClaFis > 0) Then
                    vVlrTotalCOFINS = New Decimal
                    ' A null COFINS base falls back to the item total.
                    If VarType(rsQuery.Item("VlrBaseCOFINS")) = vbNull Then
                        vVlrTotalCOFINS = modDB.gFunMostra(rsQuery, "VlrTotal", 0)
                    Else
                        vVlrTotalCOFINS = modDB.gFunMostra(rsQuery, "VlrBaseCOFINS", 0)
                    End If

                    xmlNFe.WriteStartElement("COFINSAliq")
                    xmlNFe.WriteStartElement("CST")
                    xmlNFe.WriteString("01")
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteStartElement("vBC")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotalCOFINS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    If vAliCOFINSClaFis = -1 Then


                        Dim vVlrTotalCalcCOFINS As Decimal
                        ' For example, a base of 1000 at vAliCOFINS 7.6 gives 76.00.
                        vVlrTotalCalcCOFINS = Math.Round(vVlrTotalCOFINS * CDec(vAliCOFINS) / 100, 2)
                        xmlNFe.WriteStartElement("pCOFINS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vAliCOFINS, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("vCOFINS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotalCalcCOFINS, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteEndElement()
                        ' The computed value is added to the caller's COFINS total.
                        vVlrCOFINS = vVlrCOFINS + vVlrTotalCalcCOFINS

                    Else
                        Dim vVlrTotalCalcCOFINS As Decimal
                        ' The item or classification rate is applied directly to the base. For
                        ' example, a base of 500 at 3 gives 15.00.
                        vVlrTotalCalcCOFINS = Math.Round(vVlrTotalCOFINS * vAliCOFINSClaFis / 100, 2)
                        xmlNFe.WriteStartElement("pCOFINS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vAliCOFINSClaFis, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteStartElement("vCOFINS")
                        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotalCalcCOFINS, "0.00"), ",", "."))
                        xmlNFe.WriteEndElement()
                        xmlNFe.WriteEndElement()
                        vVlrCOFINS = vVlrCOFINS + vVlrTotalCalcCOFINS
                    End If
                Else
                    xmlNFe.WriteStartElement("COFINSNT")
                    xmlNFe.WriteStartElement("CST")
                    xmlNFe.WriteString("07")
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                End If
            End If
        Else
            ' Returns and non-sale items without their own rate get non-taxed CST 07.
            xmlNFe.WriteStartElement("COFINSNT")
            xmlNFe.WriteStartElement("CST")
            xmlNFe.WriteString("07")
            xmlNFe.WriteEndElement()
            xmlNFe.WriteEndElement()
        End If

        ' Closes COFINS on every path.
        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes the ICMSUFDest group, which splits ICMS between the destination and origin states.
    ''' Every value comes from the row column of the same name.
    ''' </summary>
    Sub gFunTransmiteNFE_UFDEST(ByRef xmlNFe As System.Xml.XmlWriter, _
                                  ByRef rsQuery As SqlDataReader)

        xmlNFe.WriteStartElement("ICMSUFDest")
        xmlNFe.WriteStartElement("vBCUFDest")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vBCUFDest", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        ' vBCFCPUFDest is written only when the shared mnVersao equals "4.00" and the value is
        ' positive, so a zero base leaves the element out.
        If mnVersao = ("4.00") Then
            If modDB.gFunMostra(rsQuery, "vBCFCPUFDest", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPUFDest")
                xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vBCFCPUFDest", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
            End If
        End If

        xmlNFe.WriteStartElement("pFCPUFDest")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pFCPUFDest", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("pICMSUFDest")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pICMSUFDest", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("pICMSInter")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pICMSInter", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("pICMSInterPart")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pICMSInterPart", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vFCPUFDest")
        ' Only this value is explicitly rounded to 2 places before formatting. The other values
        ' rely on Format "0.00" alone.
        xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(modDB.gFunMostra(rsQuery, "vFCPUFDest", 0), 2), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vICMSUFDest")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vICMSUFDest", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vICMSUFRemet")
        xmlNFe.WriteString(gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vICMSUFRemet", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        ' Closes ICMSUFDest.
        xmlNFe.WriteEndElement()
    End Sub

#End Region

#Region "NFe - Referenciada - Versão 0.1"
    ''' <summary>
    ''' This Sub has no body, so a call returns without writing anything.
    ''' </summary>
    Sub gFunTransmiteNFE_COMPLEMENTAR_OLD()

    End Sub

#End Region

End Class
