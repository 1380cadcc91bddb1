' Writes the ICMS tax group for one invoice item into an NF-e XML document the caller is building,
' with one method per tax situation: CST 70 and 90, and Simples Nacional CSOSN 101, 102 and 201.
' Each method opens its group element, writes child elements in a fixed order from columns of the
' current reader row, and closes the group. The caller must therefore have the writer inside the
' item's tax element and the reader on that item's row. Amounts and rates pass through Format
' "0.00" and a comma-to-dot swap, and the FCP fields depend on the shared mnVersao being "4.00".
Option Compare Text

Partial Public Class modEnvia
    ''' <summary>
    ''' Emits ICMS70 for one item: the origin, fixed CST 70 and modBC 3, the own-ICMS block, then
    ''' the substitution-tax block, then the optional FCP-ST fields. Every Start has a matching End,
    ''' so the writer ends at the same depth it started.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS70(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS70")
        ' Origin is the first character of SitTrib only when the trimmed code has exactly three
        ' characters, e.g. "060" gives "0" and "260" gives "2". Any other length, including an
        ' empty column, writes "0".
        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()

        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()

        End If

        xmlNFe.WriteStartElement("CST")
        xmlNFe.WriteString("70")
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("modBC")
        xmlNFe.WriteString("3")
        xmlNFe.WriteEndElement()

        ' The reduction percentage is optional: a zero or missing value leaves the element out
        ' entirely instead of writing "0.00".
        If gFunMostra(rsQuery, "pRedBC", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBC")
            ' Format follows the current culture, so under a comma-decimal culture 12.5 becomes
            ' "12,50" and the substitution turns it into "12.50". Under a dot culture the replace
            ' changes nothing.
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBC", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        End If


        xmlNFe.WriteStartElement("vBC")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("pICMS")
        ' A nonzero AliICMSOut overrides PerIcms. vAliq is reused below to derive vICMS, so this
        ' choice drives both elements.
        Dim vAliq As Single = 0
        If gFunMostra(rsQuery, "AliICMSOut", 0) = 0 Then
            vAliq = gFunMostra(rsQuery, "PerIcms", 0)
        Else
            vAliq = gFunMostra(rsQuery, "AliICMSOut", 0)
        End If

        ' With gParNfeDecICMS at zero the rate is written through gFunStr instead of the fixed
        ' two-decimal form.
        If gParNfeDecICMS = 0 Then
            xmlNFe.WriteString(gFunStr(vAliq))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliq, "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("vICMS")
        ' The stored VlrIcms is used only when no rate was found but a value exists. Otherwise the
        ' value is recomputed from the base, so a nonzero rate always wins over VlrIcms. VB's And
        ' evaluates both sides here.
        If vAliq = 0 And gFunMostra(rsQuery, "VlrIcms", 0) <> 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
        Else
            ' Example: base 1000 and rate 18 give 1000*18/100 = 180, written "180.00". Math.Round
            ' to 2 places uses the default to-even rule at exact midpoints.
            xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(gFunMostra(rsQuery, "vlrBase", 0) * vAliq / 100, 2), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        ' A nonzero MVA selects ST base mode "4" and adds pMVAST. Otherwise mode "3" is written
        ' with no pMVAST.
        If gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("4")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("pMVAST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("3")
            xmlNFe.WriteEndElement()
        End If

        ' Like pRedBC, the ST reduction is written only when nonzero.
        If gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("pICMSST")

        ' When the row has no interstate ST rate, the vAliICMSNF argument supplied by the caller
        ' is used instead.
        If gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If


        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMSST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        ' FCP fields are written only for layout "4.00"; any other mnVersao value skips them.
        If mnVersao = "4.00" Then

            ' Only pFCPST is tested. Once it is positive, vBCFCPST and vFCPST are written even if
            ' they are zero.
            If gFunMostra(rsQuery, ("pFCPST"), 0) > 0 Then

                xmlNFe.WriteStartElement("vBCFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vBCFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("pFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

            End If

        End If

        ' Closes the ICMS70 group opened at the start.
        xmlNFe.WriteEndElement()

    End Sub


    ''' <summary>
    ''' Emits ICMS90 with the same sources and rules as gFunTransmiteNFE_ICMS70, plus an own-FCP
    ''' block between vICMS and the ST fields. Elements reach the output in the order written here.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS90(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS90")
        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()

        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()

        End If

        xmlNFe.WriteStartElement("CST")
        xmlNFe.WriteString("90")
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("modBC")
        xmlNFe.WriteString("3")
        xmlNFe.WriteEndElement()

        ' In this method vBC is written before pRedBC, the reverse of the ICMS70 method.
        xmlNFe.WriteStartElement("vBC")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        If gFunMostra(rsQuery, "pRedBC", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBC")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBC", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        End If
        xmlNFe.WriteStartElement("pICMS")
        Dim vAliq As Single = 0
        If gFunMostra(rsQuery, "AliICMSOut", 0) = 0 Then
            vAliq = gFunMostra(rsQuery, "PerIcms", 0)
        Else
            vAliq = gFunMostra(rsQuery, "AliICMSOut", 0)
        End If

        If gParNfeDecICMS = 0 Then
            xmlNFe.WriteString(gFunStr(vAliq))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliq, "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("vICMS")
        If vAliq = 0 And gFunMostra(rsQuery, "VlrIcms", 0) <> 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(gFunMostra(rsQuery, "vlrBase", 0) * vAliq / 100, 2), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then

            ' Unlike the FCP-ST test, own FCP needs both pFCP and vBCFCP positive, so a rate
            ' without a base writes none of the three elements.
            If gFunMostra(rsQuery, ("pFCP"), 0) > 0 And gFunMostra(rsQuery, ("vBCFCP"), 0) > 0 Then

                xmlNFe.WriteStartElement("vBCFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vBCFCP"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("pFCP"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vFCP"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

            End If

        End If


        ' The ST block follows the own-FCP fields, so its position in the output is after vFCP
        ' when those are present.
        If gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("4")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("pMVAST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("3")
            xmlNFe.WriteEndElement()
        End If

        If gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMSST")

        If gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If


        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("vICMSST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then

            ' Same rule as in ICMS70: only pFCPST decides whether all three FCP-ST elements
            ' appear.
            If gFunMostra(rsQuery, ("pFCPST"), 0) > 0 Then

                xmlNFe.WriteStartElement("vBCFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vBCFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("pFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

            End If

        End If


        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Emits ICMSSN101 with a fixed CSOSN and the Simples Nacional credit rate and value from
    ''' AliICMSCreSN and VlrIcmsCreSN. No ST or FCP fields are written.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS101(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMSSN101")

        xmlNFe.WriteStartElement("orig")
        ' There is no length check here, unlike the CST methods. Origin is whatever the first
        ' character of SitTrib is, and an empty column gives an empty orig.
        xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString("101")
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pCredSN")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSCreSN", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vCredICMSSN")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcmsCreSN", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Emits ICMSSN102 containing only origin and CSOSN. Both come from SitTrib, so this one method
    ''' serves whatever CSOSN the row carries.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS102(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMSSN102")

        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CSOSN")
        ' Characters 2 to 4 of SitTrib become the CSOSN, e.g. "0102" gives orig "0" and CSOSN
        ' "102". A three-character code such as "041" would give "41".
        xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 2, 3))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteEndElement()

    End Sub


    ''' <summary>
    ''' Emits ICMSSN201: origin, fixed CSOSN 201, the same ST block and FCP-ST rules as the CST
    ''' methods, then the credit fields. There is no own-ICMS block.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS201(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMSSN201")
        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString("201")
        xmlNFe.WriteEndElement()


        If gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("4")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("pMVAST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("3")
            xmlNFe.WriteEndElement()
        End If

        If gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", "."))

            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMSST")

        ' Falls back to the caller's vAliICMSNF when AliICMSEst is zero, as in the CST methods.
        If gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If


        xmlNFe.WriteEndElement()


        xmlNFe.WriteStartElement("vICMSST")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()


        If mnVersao = "4.00" Then

            If gFunMostra(rsQuery, ("pFCPST"), 0) > 0 Then

                xmlNFe.WriteStartElement("vBCFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vBCFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("pFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, ("vFCPST"), 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

            End If

        End If

        ' The credit fields come last, after the optional FCP-ST block, so they always close the
        ' group regardless of version.
        xmlNFe.WriteStartElement("pCredSN")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSCreSN", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vCredICMSSN")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcmsCreSN", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()


        ' Closes ICMSSN201, leaving the writer at the depth it had on entry.
        xmlNFe.WriteEndElement()

    End Sub

End Class
