' Writes the ICMS tax group of one invoice item into an NF-e XML document, with one method per CST
' code (20, 30, 40, 41, 50, 51, 60). Each method reads the current SqlDataReader row through
' gFunMostra, which takes a default for each column. Each method opens its group element, writes
' orig and a fixed CST, adds the fields its CST needs and closes only the element it opened. The
' caller must already have the writer inside the enclosing tax element and the reader on a row.
' When the module field mnVersao equals "4.00", FCP fields are added.
Option Compare Text

Imports System.Math

Imports Microsoft.SqlServer
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Web
Imports System.Web.Services.Protocols
Imports Ionic.Zip


Partial Public Class modEnvia

    ''' <summary>
    ''' Builds the CST 20 group, which has a reduced base. Elements come out in call order, so
    ''' reordering steps changes the XML sequence. Amounts are formatted with "0.00" and any comma
    ''' is swapped for a dot, so 12,5 becomes "12.50" under a comma-decimal culture.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS20(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        Dim dMvaProd As Single = 0

        xmlNFe.WriteStartElement("ICMS20")
        ' orig is the first character of SitTrib only when the trimmed code is exactly three
        ' characters: "020" gives "0" and "220" gives "2". Any other length, including empty,
        ' writes "0". Every method here repeats this rule.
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
        xmlNFe.WriteString("20")
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("modBC")
        xmlNFe.WriteString("3")
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pRedBC")
        ' For CST 20, pRedBC is written even when it is zero. In CST 51 it is written only when it
        ' is nonzero.
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBC", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vBC")
        ' vlrBase is also the base that the computed vICMS below multiplies.
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMS")
        ' If gParNfeDecICMS is zero, the rate goes through gFunStr unchanged. Any other value
        ' forces two decimals, so 18 becomes "18.00".
        If gParNfeDecICMS = 0 Then
            xmlNFe.WriteString(gFunStr(gFunMostra(rsQuery, "PerIcms", 0)))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "PerIcms", 0), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMS")
        ' A stored VlrIcms is used only when the rate is zero and the value is not. Otherwise
        ' vICMS is recomputed as base times rate / 100, rounded to 2 places: vlrBase 1000 and
        ' PerIcms 18 give "180.00". Math.Round with no mode rounds midpoints to even.
        If gFunMostra(rsQuery, "PerIcms", 0) = 0 And gFunMostra(rsQuery, "VlrIcms", 0) <> 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(((gFunMostra(rsQuery, "vlrBase", 0) * gFunMostra(rsQuery, "PerIcms", 0)) / 100), 2), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then
            ' The three fields are written together only when pFCP is above zero. Zero or
            ' negative omits all of them.
            If gFunMostra(rsQuery, "pFCP", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vBCFCP", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pFCP", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCP", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
            End If

        End If

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds the CST 30 group, which carries only substitution (ST) fields and no own-operation
    ''' base or ICMS value. vAliICMSNF is the rate used for pICMSST when the row has none.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS30(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        Dim dMvaProd As Single = 0

        xmlNFe.WriteStartElement("ICMS30")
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
        xmlNFe.WriteString("30")
        xmlNFe.WriteEndElement()

        ' A nonzero VlrMVA selects modality 4 and adds pMVAST. A zero value selects modality 3 and
        ' omits pMVAST.
        If gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then

            xmlNFe.WriteStartElement("modBCST") '   Modalidade de determinação da BC do ICMS ST  0=Preço tabelado ou máximo;  1=Lista Negativa (valor);  2=Lista Positiva (valor);  3=Lista Neutra (valor);  4=Margem Valor Agregado (%);  5=Pauta (valor);
            xmlNFe.WriteString("4")
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("pMVAST")   ' Percentual da Margem de Valor Adicionado do ICMS ST
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

        Else
            xmlNFe.WriteStartElement("modBCST")
            xmlNFe.WriteString("3")
            xmlNFe.WriteEndElement()
        End If

        ' pRedBCST is left out entirely when it is zero.
        If gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("vBCST")
        ' vBCST and vICMSST both come from stored columns (VlrBaseSub, vlrICMSSub); neither is
        ' computed from the rate here.
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMSST") '   Percentual do ICMS ST
        ' An AliICMSEst of zero falls back to the vAliICMSNF argument. For example, AliICMSEst 0
        ' with vAliICMSNF 17 writes "17.00".
        If gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMSST") '   Valor do ICMS ST
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then
            ' The ST variant of the FCP trio. It is emitted only under version "4.00" and only
            ' when pFCPST is above zero.
            If gFunMostra(rsQuery, "pFCPST", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vBCFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCPST")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCPST", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

            End If

        End If

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds the CST 40 group. It adds the desoneration pair only when the row has a desonerated
    ''' amount.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS40(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS40")

        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")    '   Origem da Mercadoria:  0=Nacional;  1=Estrangeira - Importação direta;  2=Estrangeira - Adquirida no mercado interno;
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("CST")    '   Tributação do ICMS    40 Isenta  41 Não Tributada  50 Suspensão
        xmlNFe.WriteString("40")
        xmlNFe.WriteEndElement()

        ' vICMSDeson and motDesICMS are written together or not at all. motDesICMS is always the
        ' fixed value 7, whatever the row holds.
        If gFunMostra(rsQuery, "VlrICMSDeson", 0) <> 0 Then
            xmlNFe.WriteStartElement("vICMSDeson")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrICMSDeson", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("motDesICMS")
            xmlNFe.WriteString("7")
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' CST 41 is written inside an element named ICMS40, the group that the CST comment shows also
    ''' covering 40 and 50. Unlike gFunTransmiteNFE_ICMS40, it writes only orig and CST.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS41(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS40")

        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")    '   Origem da Mercadoria:  0=Nacional;  1=Estrangeira - Importação direta;  2=Estrangeira - Adquirida no mercado interno;
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("CST")    '   Tributação do ICMS    40 Isenta  41 Não Tributada  50 Suspensão
        xmlNFe.WriteString("41")
        xmlNFe.WriteEndElement()

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' CST 50 also uses the ICMS40 element and, like CST 41, writes only orig and CST.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS50(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS40")

        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")    '   Origem da Mercadoria:  0=Nacional;  1=Estrangeira - Importação direta;  2=Estrangeira - Adquirida no mercado interno;
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("CST")    '   Tributação do ICMS    40 Isenta  41 Não Tributada  50 Suspensão
        xmlNFe.WriteString("50")
        xmlNFe.WriteEndElement()

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds the CST 51 group. The base, rate and value fields depend on FlaNaoICMS and on whether
    ''' a deferral percentage is present.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS51(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS51")

        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")    '   Origem da Mercadoria:  0=Nacional;  1=Estrangeira - Importação direta;  2=Estrangeira - Adquirida no mercado interno;
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("CST")
        xmlNFe.WriteString("51")
        xmlNFe.WriteEndElement()

        ' Any nonzero FlaNaoICMS skips modBC, vBC, pICMS and vICMS, leaving only orig, CST and
        ' possibly the FCP fields.
        If gFunMostra(rsQuery, "FlaNaoICMS", 0) = 0 Then
            xmlNFe.WriteStartElement("modBC") '   Modalidade de determinação da BC do ICMS  0=Margem Valor Agregado (%);  1=Pauta (Valor);  2=Preço Tabelado Máx. (valor);  3=valor da operação.
            xmlNFe.WriteString("3")
            xmlNFe.WriteEndElement()

            ' Here a zero reduction percentage omits pRedBC, unlike CST 20.
            If gFunMostra(rsQuery, "pRedBC", 0) <> 0 Then
                xmlNFe.WriteStartElement("pRedBC")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBC", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
            End If

            xmlNFe.WriteStartElement("vBC")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("pICMS")
            If gParNfeDecICMS = 0 Then
                xmlNFe.WriteString(gFunStr(gFunMostra(rsQuery, "PerIcms", 0)))
            Else
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "PerIcms", 0), "0.00"), ",", "."))
            End If
            xmlNFe.WriteEndElement()

            ' A nonzero pDif writes the deferral quartet. vICMS then comes from the stored VlrIcms
            ' rather than from the base times rate.
            If gFunMostra(rsQuery, "pDif", 0) <> 0 Then
                xmlNFe.WriteStartElement("vICMSOp")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vICMSOp", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pDif")
                ' pDif is the only field here formatted to four decimals: 33.3333 stays "33.3333".
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pDif", 0), "0.0000"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vICMSDif")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vICMSDif", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vICMS")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

            Else
                ' With no deferral, vICMS follows the same stored-or-computed rule as CST 20.
                xmlNFe.WriteStartElement("vICMS")
                If gFunMostra(rsQuery, "PerIcms", 0) = 0 And gFunMostra(rsQuery, "VlrIcms", 0) <> 0 Then
                    xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
                Else
                    xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(((gFunMostra(rsQuery, "vlrBase", 0) * gFunMostra(rsQuery, "PerIcms", 0)) / 100), 2), "0.00"), ",", "."))
                End If
                xmlNFe.WriteEndElement()
            End If

        End If

        ' This FCP block sits outside the FlaNaoICMS test, so it can appear even when the base and
        ' rate fields were skipped.
        If mnVersao = "4.00" Then
            If gFunMostra(rsQuery, "pFCP", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vBCFCP", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("pFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pFCP", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCP")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCP", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
            End If

        End If

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds the CST 60 group for ST already retained earlier. The retained base and value come
    ''' from the *Cpa columns.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS60(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As System.Data.SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS60")

        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then
            xmlNFe.WriteStartElement("orig")    '   Origem da Mercadoria:  0=Nacional;  1=Estrangeira - Importação direta;  2=Estrangeira - Adquirida no mercado interno;
            xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1))
            xmlNFe.WriteEndElement()
        Else
            xmlNFe.WriteStartElement("orig")
            xmlNFe.WriteString("0")
            xmlNFe.WriteEndElement()
        End If

        xmlNFe.WriteStartElement("CST")
        xmlNFe.WriteString("60")
        xmlNFe.WriteEndElement()

        ' vBCSTRet is always written, even when the value is zero.
        xmlNFe.WriteStartElement("vBCSTRet")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseSubCpa", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then
            ' Under version "4.00", pST is written even when it is zero, and vICMSSubstituto is
            ' then computed from it.
            xmlNFe.WriteStartElement("pST")
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pST", 0), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

            xmlNFe.WriteStartElement("vICMSSubstituto")
            ' vICMSSubstituto is VlrTotal times pST / 100, rounded to 2 places. VlrTotal 250 and
            ' pST 18 give "45.00".
            xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(((gFunMostra(rsQuery, "VlrTotal", 0) * gFunMostra(rsQuery, "pST", 0)) / 100), 2), "0.00"), ",", "."))
            xmlNFe.WriteEndElement()

        End If

        ' vICMSSTRet must follow the version "4.00" pair because elements are written in call
        ' order.
        xmlNFe.WriteStartElement("vICMSSTRet")
        xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrICMSSubCpa", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then
            ' The retained-FCP trio is emitted only under version "4.00" when pFCPSTRet is above
            ' zero. A zero or negative value omits all three.
            If gFunMostra(rsQuery, "pFCPSTRet", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPSTRet")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vBCFCPSTRet", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("pFCPSTRet")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pFCPSTRet", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                xmlNFe.WriteStartElement("vFCPSTRet")
                xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCPSTRet", 0), "0.00"), ",", "."))
                xmlNFe.WriteEndElement()
            End If
        End If

        xmlNFe.WriteEndElement()

    End Sub

End Class
