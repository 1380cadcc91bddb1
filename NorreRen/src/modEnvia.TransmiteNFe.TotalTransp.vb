' Writes two sections of an electronic invoice XML: the "total" block with its ICMSTot amounts,
' and the "transp" block describing freight, carrier, vehicle and volumes. Both methods write into
' an XmlWriter the caller already has open and read from a SqlDataReader the caller has already
' placed on the invoice's row. Each method opens and closes its own outer elements, so the caller
' must call each one at the point in the document where that section belongs. Decimal amounts go
' through Format with "0.00" and then gFunStrSubstitui with "," and ".", so a comma produced under
' a comma-decimal culture becomes a dot. Option Compare Text makes string comparisons such as
' mnVersao = "4.00" and vfinNFe = "4" text-based rather than binary.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Xml.Schema
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class modEnvia
    ''' <summary>
    ''' Amounts come from reader columns except vFCPUFDest, vICMSUFDest, vICMSUFRemet, vPIS,
    ''' vCOFINS, vTotTrib and the complement value, which the caller passes in. vFlaComp = 2 makes
    ''' vVlrTotComp replace both vProd and vNF.
    ''' </summary>
    Public Sub gFunTransmiteNFE_total(ByVal vTotTrib As Decimal, ByVal vFCPUFDest As Decimal, ByVal vICMSUFDest As Decimal, ByVal vICMSUFRemet As Decimal, ByVal vFlaComp As Integer, ByVal vVlrTotComp As Single, ByVal vVlrPIS As Single, ByVal vVlrCOFINS As Single, ByVal vfinNFe As String, ByRef xmlNFe As XmlWriter, ByRef rsQuery As SqlDataReader)
        '   *** Dados do total da NFE *** 
        xmlNFe.WriteStartElement("total")
        ' Children are emitted in a fixed sequence, and that sequence is the element order of the
        ' output, so new fields must be inserted at their correct position.
        xmlNFe.WriteStartElement("ICMSTot")

        xmlNFe.WriteStartElement("vBC")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "ValorBaseICMS", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMS")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrICMS", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMSDeson")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrICMSDeson", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        ' These three values are written only when nonzero; a zero omits the element instead of
        ' writing 0.00.
        If vFCPUFDest <> 0 Then
            xmlNFe.WriteStartElement("vFCPUFDest")
            xmlNFe.WriteString(gFunStrSubstitui(Format(vFCPUFDest, "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        If vICMSUFDest <> 0 Then
            xmlNFe.WriteStartElement("vICMSUFDest")
            xmlNFe.WriteString(gFunStrSubstitui(Format(vICMSUFDest, "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        If vICMSUFRemet <> 0 Then
            xmlNFe.WriteStartElement("vICMSUFRemet")
            xmlNFe.WriteString(gFunStrSubstitui(Format(vICMSUFRemet, "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        ' vFCP, and later vFCPST and vFCPSTRet, exist only when the module-level mnVersao is
        ' "4.00"; for any other version these elements are left out.
        If mnVersao = "4.00" Then
            xmlNFe.WriteStartElement("vFCP")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCP", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then
            xmlNFe.WriteStartElement("vFCPST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCPST", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("vFCPSTRet")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCPSTRet", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vProd")
        ' With vFlaComp = 2, vProd is the complement amount alone, e.g. vVlrTotComp 15.5 gives
        ' "15.50" whatever ValorTotalProd holds.
        If vFlaComp = 2 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotComp, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "ValorTotalProd", 0), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vFrete")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrFrete", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vSeg")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrSeguro", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vDesc")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrDesc", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vII")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrII", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        ' When vfinNFe is "4", vIPI is forced to "0.00" and the VlrIPI column is reported as
        ' vIPIDevol instead, e.g. VlrIPI 12.3 gives vIPI 0.00 and vIPIDevol 12.30; otherwise each
        ' comes from its own column.
        If vfinNFe = "4" Then
            xmlNFe.WriteStartElement("vIPI")
            xmlNFe.WriteString(gFunStrSubstitui(Format(0, "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("vIPIDevol")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIPI", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("vIPI")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIPI", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("vIPIDevol")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vIPIDevol", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        ' PIS and COFINS totals come from the Single parameters, not from the reader.
        xmlNFe.WriteStartElement("vPIS")
        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrPIS, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vCOFINS")
        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrCOFINS, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vOutro")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrOutros", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vNF")
        ' vNF follows the same vFlaComp = 2 rule as vProd; otherwise a nonzero vVlrTotComp is
        ' added to VlrTotal, e.g. 100 + 15.5 gives "115.50".
        If vFlaComp = 2 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrTotComp, "0.00"), ",", "."))
        Else
            If vVlrTotComp = 0 Then
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrTotal", 0), "0.00"), ",", "."))
            Else
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrTotal", 0) + vVlrTotComp, "0.00"), ",", "."))
            End If
        End If
        xmlNFe.WriteEndElement()

        'Valor Trib
        If vTotTrib <> 0 Then
            xmlNFe.WriteStartElement("vTotTrib")
            xmlNFe.WriteString(gFunStrSubstitui(Format(vTotTrib, "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        ' The first call closes ICMSTot and the second closes total; removing either leaves the
        ' writer nested at the wrong level for the caller.
        xmlNFe.WriteEndElement()
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes transp; modFrete is always written, while transporta, veicTransp and vol appear only
    ''' when their key columns have data.
    ''' </summary>
    Public Sub gFunTransmiteNFE_transp(ByVal vCodNF As String, ByRef xmlNFe As XmlWriter, ByRef rsQuery As SqlDataReader)
        '   *** Dados da Transportadora *** 
        xmlNFe.WriteStartElement("transp")
        xmlNFe.WriteStartElement("modFrete")
        ' A DBNull modFrete falls back to FreCta: empty gives "0", 1 gives "0", 2 gives "1"; any
        ' other FreCta value writes no text, leaving modFrete empty.
        If VarType(rsQuery("modFrete")) = vbNull Then
            If gFunMostra(rsQuery, "FreCta", "") = "" Then
                xmlNFe.WriteString("0")
            Else
                If gFunMostra(rsQuery, "FreCta", "") = 1 Then
                    xmlNFe.WriteString("0")
                ElseIf gFunMostra(rsQuery, "FreCta", "") = 2 Then
                    xmlNFe.WriteString("1")
                End If

            End If
        Else
            ' A non-null modFrete is written as is, only trimmed.
            xmlNFe.WriteString(Trim(rsQuery("modFrete")))
        End If

        xmlNFe.WriteEndElement()

        ' The carrier block depends on a nonempty FreNom; without a name, document, IE and address
        ' are skipped even when present.
        If gFunMostra(rsQuery, "FreNom", "") <> "" Then
            xmlNFe.WriteStartElement("transporta")

            If gFunMostra(rsQuery, "FreCGCCPF", "") <> "" Then

                ' More than 11 characters after trimming is treated as CNPJ, otherwise CPF, e.g.
                ' 14 digits gives CNPJ and 11 gives CPF; the value written is the untrimmed
                ' column.
                If Len(Trim(gFunMostra(rsQuery, "FreCGCCPF", ""))) > 11 Then

                    xmlNFe.WriteStartElement("CNPJ")
                    xmlNFe.WriteString(gFunMostra(rsQuery, "FreCGCCPF", ""))
                    xmlNFe.WriteEndElement()

                Else

                    xmlNFe.WriteStartElement("CPF")
                    xmlNFe.WriteString(gFunMostra(rsQuery, "FreCGCCPF", ""))
                    xmlNFe.WriteEndElement()

                End If

            End If

            xmlNFe.WriteStartElement("xNome")
            xmlNFe.WriteString(gFunMostra(rsQuery, "FreNom", ""))
            xmlNFe.WriteEndElement()

            ' IE is tested and written after passing through gFunRetornaNumero, so the emptiness
            ' check applies to the result of that call, not to the raw column.
            If gFunRetornaNumero(gFunMostra(rsQuery, "FreIE", "")) <> "" Then

                xmlNFe.WriteStartElement("IE")
                xmlNFe.WriteString(gFunRetornaNumero(gFunMostra(rsQuery, "FreIE", "")))
                xmlNFe.WriteEndElement()

            End If


            If gFunMostra(rsQuery, "FreEndNom", "") <> "" Then

                xmlNFe.WriteStartElement("xEnder")
                xmlNFe.WriteString(gFunMostra(rsQuery, "FreEndNom", ""))
                xmlNFe.WriteEndElement()

            End If

            If gFunMostra(rsQuery, "FreEndMun", "") <> "" Then

                xmlNFe.WriteStartElement("xMun")
                xmlNFe.WriteString(gFunMostra(rsQuery, "FreEndMun", ""))
                xmlNFe.WriteEndElement()

            End If

            If gFunMostra(rsQuery, "FreEndUf", "") <> "" Then

                xmlNFe.WriteStartElement("UF")
                xmlNFe.WriteString(gFunMostra(rsQuery, "FreEndUf", ""))
                xmlNFe.WriteEndElement()

            End If


            xmlNFe.WriteEndElement()

        End If

        ' The vehicle block is keyed on the plate; its UF is written even when FreUfPlaca is
        ' empty.
        If gFunMostra(rsQuery, "FrePlaca", "") <> "" Then

            xmlNFe.WriteStartElement("veicTransp")

            xmlNFe.WriteStartElement("placa")
            xmlNFe.WriteString(gFunMostra(rsQuery, "FrePlaca", ""))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("UF")
            xmlNFe.WriteString(gFunMostra(rsQuery, "FreUfPlaca", ""))
            xmlNFe.WriteEndElement()

            If gFunMostra(rsQuery, "FreCodANTT", "") <> "" Then
                xmlNFe.WriteStartElement("RNTC")
                xmlNFe.WriteString(gFunMostra(rsQuery, "FreCodANTT", ""))
                xmlNFe.WriteEndElement()
            End If

            xmlNFe.WriteEndElement()

        End If

        ' The volume block exists only for a nonzero FreQtd, written with format "0" so a whole
        ' quantity like 3 prints as "3".
        If gFunMostra(rsQuery, "FreQtd", 0) <> 0 Then

            xmlNFe.WriteStartElement("vol")

            xmlNFe.WriteStartElement("qVol")
            xmlNFe.WriteString(Format(gFunMostra(rsQuery, "FreQtd", 0), "0"))
            xmlNFe.WriteEndElement()

            If gFunMostra(rsQuery, "FreEsp", "") <> "" Then
                xmlNFe.WriteStartElement("esp")
                xmlNFe.WriteString(gFunMostra(rsQuery, "FreEsp", ""))
                xmlNFe.WriteEndElement()

            End If

            If gFunMostra(rsQuery, "FreMarca", "") <> "" Then
                xmlNFe.WriteStartElement("marca")
                xmlNFe.WriteString(gFunMostra(rsQuery, "FreMarca", ""))
                xmlNFe.WriteEndElement()
            End If

            ' When mnFlaPrtNfFrete is 1, the volume number is the invoice code run through Val and
            ' Trim, e.g. "000123" becomes "123"; otherwise FreNum is written only when nonempty.
            If mnFlaPrtNfFrete = 1 Then

                xmlNFe.WriteStartElement("nVol")
                xmlNFe.WriteString(Trim(Val(vCodNF)))
                xmlNFe.WriteEndElement()

            Else
                If gFunMostra(rsQuery, "FreNum", "") <> "" Then
                    xmlNFe.WriteStartElement("nVol")
                    xmlNFe.WriteString(gFunMostra(rsQuery, "FreNum", ""))
                    xmlNFe.WriteEndElement()
                End If

            End If

            ' Weights use three decimals, e.g. 12.5 becomes "12.500".
            xmlNFe.WriteStartElement("pesoL")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "PesLiq", 0), "0.000"), ",", "."))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("pesoB")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "PesBru", 0), "0.000"), ",", "."))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteEndElement()

        End If

        ' Closes transp; the child blocks above have each closed their own elements, so this
        ' matches the opening at the top of the method.
        xmlNFe.WriteEndElement()
    End Sub

End Class
