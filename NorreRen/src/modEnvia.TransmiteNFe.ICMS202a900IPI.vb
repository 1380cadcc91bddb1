' Writes the Simples Nacional ICMS groups (ICMSSN202, ICMSSN500, ICMSSN900) and the IPI group of
' one NF-e item into an XmlWriter, taking every value from the current row of a SqlDataReader
' through modDB.gFunMostra, whose second argument is the fallback value. Each method opens its
' group element, writes the children in a fixed order and closes the group, so the caller must
' already have the writer inside the item's tax element and the reader on the item's row. Monetary
' and percentage values go through Format "0.00" and then a comma-to-dot swap, so the XML always
' carries a dot decimal whatever the machine locale is. The module-level mnVersao gates the fields
' written only for version 4.00. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Imports System.Xml
Imports System.Xml.Schema
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Web
Imports System.IO.Stream

Partial Public Class modEnvia

    '************************************************************************************************************************************************
    '
    'NFe para empresas do SIMPLES Nacional - HOMOLOGADAS nas versões 2.00, 3.10 e VERSAO 4.00 - Dezembro/2018
    '
    '************************************************************************************************************************************************

    Public Sub gFunTransmiteNFE_ICMS202(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        'ICMS 202 - Tributada pelo Simples Nacional com permissão de crédito e com cobrança do ICMS por Substituição Tributária
        'ICMS 203 - Isenção do ICMS nos Estados da BA,MA,DF,MG,MT,PB,RR,GO,SE,PE Orientações diferentes quanto ao “modBCST” e “pMVAST” em cada estado.

        xmlNFe.WriteStartElement("ICMSSN202")

        xmlNFe.WriteStartElement("orig")
        ' orig is the first character of SitTrib and CSOSN is the next three, so a SitTrib of
        ' "0202" gives orig "0" and CSOSN "202". This lets the same group carry a 202 or 203 code
        ' taken from the data.
        xmlNFe.WriteString(Mid(modDB.gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString(Mid(modDB.gFunMostra(rsQuery, "SitTrib", ""), 2, 3))
        xmlNFe.WriteEndElement()

        ' A non-zero MVA produces modBCST "4" followed by pMVAST. With a zero MVA, only modBCST
        ' "3" is written and pMVAST is left out.
        If modDB.gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("4")
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("pMVAST")
            ' Under a comma-decimal locale, an MVA of 40.5 formats as "40,50" and is written as
            ' "40.50". The "0.00" pattern has no thousands separator, so only the decimal mark is
            ' swapped.
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("3")
            xmlNFe.WriteEndElement()
        End If

        ' pRedBCST is emitted only when the reduction is non-zero. A zero reduction omits the
        ' element instead of writing "0.00".
        If modDB.gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST")
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMSST")
        ' The ST rate comes from AliICMSEst on the row. When that is zero, the vAliICMSNF passed
        ' in by the caller is used, so AliICMSEst 0 with vAliICMSNF 18 writes "18.00".
        If modDB.gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMSST")
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        '--------- apenas para Versão 4.00
        If mnVersao = "4.00" Then
            ' The FCP-ST trio is written only under version 4.00 and only for a strictly positive
            ' pFCPST. A zero or negative rate omits all three elements together.
            If modDB.gFunMostra(rsQuery, "pFCPST", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPST")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vBCFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'I20a
                xmlNFe.WriteStartElement("pFCPST")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'I20b
                xmlNFe.WriteStartElement("vFCPST")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'I20d
            End If
        End If

        ' This closes ICMSSN202, which is the element name for both 202 and 203 CSOSN values.
        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds the ICMSSN500 group from the SitTrib origin and the retained ST base and value
    ''' columns, with extra version 4.00 fields.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS500(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMSSN500")

        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(Mid(modDB.gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
        xmlNFe.WriteEndElement()

        '090808
        xmlNFe.WriteStartElement("CSOSN")
        ' CSOSN is fixed at "500" rather than taken from SitTrib, so only the origin digit comes
        ' from the row.
        xmlNFe.WriteString("500")
        xmlNFe.WriteEndElement()
        '090808

        xmlNFe.WriteStartElement("vBCSTRet")
        ' The retained ST base comes from VlrBaseSubCpa and is always written, as "0.00" when the
        ' column is zero.
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrBaseSubCpa", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        '------------apenas para Versão 4.00
        If mnVersao = "4.00" Then
            ' pST and vICMSSubstituto are written unconditionally under 4.00, between vBCSTRet and
            ' vICMSSTRet. Moving this block changes the element order in the output.
            xmlNFe.WriteStartElement("pST")
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pST", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("vICMSSubstituto")
            ' vICMSSubstituto is computed here rather than read. It is VlrTotal times pST divided
            ' by 100, rounded to two places, so VlrTotal 250.00 with pST 18 gives 45.00.
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(Math.Round((modDB.gFunMostra(rsQuery, "VlrTotal", 0) * modDB.gFunMostra(rsQuery, "pST", 0)) / 100, 2), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If


        xmlNFe.WriteStartElement("vICMSSTRet")
        ' The retained ST value comes from vlrICMSSubCpa. It is written after the 4.00 block, so
        ' the output order is base, rate, substitute value, then this value.
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vlrICMSSubCpa", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        '--------- apenas para Versão 4.00
        If mnVersao = "4.00" Then
            ' The retained FCP trio follows the same rule as in ICMSSN202. It is emitted only
            ' under 4.00 when pFCPSTRet is greater than zero.
            If modDB.gFunMostra(rsQuery, "pFCPSTRet", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPSTRet")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vBCFCPSTRet", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'N27a
                xmlNFe.WriteStartElement("pFCPSTRet")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pFCPSTRet", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'N27b
                xmlNFe.WriteStartElement("vFCPSTRet")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vFCPSTRet", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'N27d
            End If
        End If

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds ICMSSN900, which carries its own ICMS base, rate and value, then the ST fields, then
    ''' the Simples Nacional credit. vAliICMSNF serves as the fallback ST rate.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS900(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        'ICMS 202 - Tributada pelo Simples Nacional com permite de credito e com cobrança do ICMS por ST
        'ICMS 900 - Outros

        xmlNFe.WriteStartElement("ICMSSN900")

        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(Mid(modDB.gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString("900")
        xmlNFe.WriteEndElement()

        '090808
        xmlNFe.WriteStartElement("modBC")
        ' modBC is always "3" here; no column is read for it.
        xmlNFe.WriteString("3")
        xmlNFe.WriteEndElement()
        '090808

        xmlNFe.WriteStartElement("vBC")
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        ' As with pRedBCST, pRedBC is omitted entirely when the reduction is zero.
        If modDB.gFunMostra(rsQuery, "pRedBC", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBC")
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pRedBC", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("pICMS")
        'Alterado por causa da sefaz que lançou restrição para notas com alíquota de ICMS zero destacado
        Dim vPerICMS As Single = 0
        ' The rate prefers AliICMSOut and falls back to PerIcms only when AliICMSOut is zero.
        ' vPerICMS is reused below to compute vICMS, so both elements use the same rate.
        If modDB.gFunMostra(rsQuery, "AliICMSOut", 0) = 0 Then
            vPerICMS = modDB.gFunMostra(rsQuery, "PerIcms", 0)
        Else
            vPerICMS = modDB.gFunMostra(rsQuery, "AliICMSOut", 0)
        End If
        ' With gParNfeDecICMS at zero the rate goes through gFunStr. Any other setting formats it
        ' with two decimals and a dot.
        If gParNfeDecICMS = 0 Then
            xmlNFe.WriteString(gFunStr(vPerICMS))
        Else
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(vPerICMS, "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMS")
        ' A stored VlrIcms is used only when the chosen rate is zero and VlrIcms is non-zero.
        ' Otherwise the value is recomputed as vlrBase times the rate divided by 100, rounded to
        ' two places: a base of 1000.00 at 12 gives "120.00", and a zero rate with a zero VlrIcms
        ' gives "0.00".
        If vPerICMS = 0 And modDB.gFunMostra(rsQuery, "VlrIcms", 0) <> 0 Then
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(Math.Round((modDB.gFunMostra(rsQuery, "vlrBase", 0) * vPerICMS) / 100, 2), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        ' modBCST has three outcomes. A non-zero MVA gives "4" with pMVAST. Otherwise "3" is
        ' written when both VlrBaseSub and vlrICMSSub are non-zero, and "0" in every other case.
        ' VB's And evaluates both sides here.
        If modDB.gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("4")
            xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("pMVAST")
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        Else
            If modDB.gFunMostra(rsQuery, "VlrBaseSub", 0) <> 0 And modDB.gFunMostra(rsQuery, "vlrICMSSub", 0) <> 0 Then
                xmlNFe.WriteStartElement("modBCST")
                xmlNFe.WriteString("3")
                xmlNFe.WriteEndElement()
            Else
                xmlNFe.WriteStartElement("modBCST")
                xmlNFe.WriteString("0")
                xmlNFe.WriteEndElement()
            End If
        End If

        If modDB.gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST")
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        ' vBCST and vICMSST are written even when zero, unlike the optional reduction element
        ' above them.
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMSST")
        ' This uses the same AliICMSEst fallback to vAliICMSNF as in ICMSSN202.
        If modDB.gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMSST")
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        '--------- apenas para Versão 4.00
        If mnVersao = "4.00" Then
            ' The FCP-ST trio is written under 4.00 for a positive pFCPST. It comes before the
            ' credit fields, so the credit always closes the group.
            If modDB.gFunMostra(rsQuery, "pFCPST", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPST")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vBCFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'I20a
                xmlNFe.WriteStartElement("pFCPST")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "pFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'I20b
                xmlNFe.WriteStartElement("vFCPST")
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "vFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                'I20d
            End If
        End If

        xmlNFe.WriteStartElement("pCredSN")
        ' pCredSN and vCredICMSSN are always written, as "0.00" when the credit columns are zero.
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "AliICMSCreSN", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vCredICMSSN")
        xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrIcmsCreSN", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes the item's IPI group. It is an IPITrib block when PerIPI is positive or VlrIPI is
    ''' non-zero, and an IPINT block otherwise. Both branches repeat the same cEnq logic.
    ''' </summary>
    Public Sub gFunTransmiteNFE_nItem_IPI(ByVal vTipNFe As String, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        If modDB.gFunMostra(rsQuery, "PerIPI", 0) > 0 Or modDB.gFunMostra(rsQuery, "VlrIPI", 0) <> 0 Then
            xmlNFe.WriteStartElement("IPI")

            xmlNFe.WriteStartElement("cEnq")
            ' An empty cEnqIPI is replaced by "999", so cEnq is never written empty.
            If modDB.gFunMostra(rsQuery, "cEnqIPI", "") = "" Then
                xmlNFe.WriteString("999")
            Else
                xmlNFe.WriteString(modDB.gFunMostra(rsQuery, "cEnqIPI", ""))
            End If
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("IPITrib")

            xmlNFe.WriteStartElement("CST")
            ' A CSTIPI of 00, 49, 50 or 99 is written as read. The write for a non-"0" vTipNFe
            ' passes "50" as the fallback while the test passes "00", so the fallback can differ
            ' between test and write. Any other code becomes "00" when vTipNFe is "0" and "50"
            ' otherwise, so CSTIPI "01" with vTipNFe "1" writes "50".
            If modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "00" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "49" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "50" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "99" Then
                If vTipNFe = "0" Then
                    xmlNFe.WriteString(modDB.gFunMostra(rsQuery, "CSTIPI", "00"))
                Else
                    xmlNFe.WriteString(modDB.gFunMostra(rsQuery, "CSTIPI", "50"))
                End If
            Else
                If vTipNFe = "0" Then
                    xmlNFe.WriteString("00")
                Else
                    xmlNFe.WriteString("50")
                End If
            End If
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("vBC")
            ' The IPI base is the sum of VlrTotal, VlrII and VlrFreteIPI. For example, 100.00 +
            ' 10.00 + 5.00 is written as "115.00".
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrTotal", 0) + modDB.gFunMostra(rsQuery, "VlrII", 0) + modDB.gFunMostra(rsQuery, "VlrFreteIPI", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

            'alterado em 16/06/2015
            xmlNFe.WriteStartElement("pIPI")
            xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "PerIPI", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("vIPI")
            ' With PerIPI at zero and a non-zero VlrIPI, that stored value is written while pIPI
            ' above shows "0.00". Otherwise vIPI is VlrTotalIPI rounded to two places, not a
            ' product of base and rate.
            If modDB.gFunMostra(rsQuery, "PerIPI", 0) = 0 And modDB.gFunMostra(rsQuery, "VlrIPI", 0) <> 0 Then
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(modDB.gFunMostra(rsQuery, "VlrIPI", 0), "0.00"), ",", "."))
            Else
                xmlNFe.WriteString(modGL.gFunStrSubstitui(Format(Math.Round(modDB.gFunMostra(rsQuery, "VlrTotalIPI", 0), 2), "0.00"), ",", "."))
            End If
            xmlNFe.WriteEndElement()

            ' These two closes end IPITrib and then IPI, in that order, leaving the writer back at
            ' the item's tax level.
            xmlNFe.WriteEndElement() 'IPITrib

            xmlNFe.WriteEndElement() 'IPI

        Else
            xmlNFe.WriteStartElement("IPI")

            xmlNFe.WriteStartElement("cEnq")
            If modDB.gFunMostra(rsQuery, "cEnqIPI", "") = "" Then
                xmlNFe.WriteString("999")
            Else
                xmlNFe.WriteString(modDB.gFunMostra(rsQuery, "cEnqIPI", ""))
            End If
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("IPINT")
            xmlNFe.WriteStartElement("CST")
            ' Codes 01 to 05 and 51 to 55 pass through as read. Anything else becomes "01" when
            ' vTipNFe is "0" and "51" otherwise, so this block never writes a code outside those
            ' lists.
            If modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "01" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "02" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "03" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "04" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "05" Or
            modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "51" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "52" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "53" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "54" Or modDB.gFunMostra(rsQuery, "CSTIPI", "00") = "55" Then
                xmlNFe.WriteString(modDB.gFunMostra(rsQuery, "CSTIPI", ""))
            Else
                If vTipNFe = "0" Then
                    xmlNFe.WriteString("01")
                Else
                    xmlNFe.WriteString("51")
                End If
            End If
            xmlNFe.WriteEndElement()

            ' IPINT carries only CST, with no base or value, and is closed before the enclosing
            ' IPI.
            xmlNFe.WriteEndElement() 'IPINT

            xmlNFe.WriteEndElement() 'IPI

        End If

    End Sub

End Class
