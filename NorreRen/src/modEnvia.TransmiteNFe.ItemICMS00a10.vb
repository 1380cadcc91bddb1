' Writes parts of an NF-e XML document from the current row of a SqlDataReader: the pickup or
' delivery address block, the per-item order reference, import declaration (DI) data, fuel data,
' and the ICMS groups for CST 00 and 10. Each sub writes into an XmlWriter that the caller has
' already positioned, and closes every element it opens, so the caller's nesting is left intact.
' Columns are read through gFunMostra with a default value, and text passes through gFunRetHTML.
' Money and rate values are formatted as "0.00" with commas turned into dots, and some elements
' depend on mnVersao. Option Compare Text makes the string comparisons here, such as EndNomEnt
' against EndNom, case-insensitive.
Option Compare Text


Imports System.Xml
Imports System.Drawing.Imaging
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports Gma.QrCodeNet.Encoding
Imports Gma.QrCodeNet.Encoding.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class modEnvia

    ''' <summary>
    ''' Writes the block only when the row has a delivery street name that differs from the main
    ''' address street. A row with no separate delivery street therefore produces no element.
    ''' </summary>
    Public Sub gFunTransmiteNFE_entrega(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        If gFunMostra(rsQuery, "EndNomEnt", "") <> "" And gFunMostra(rsQuery, "EndNomEnt", "") <> gFunMostra(rsQuery, "EndNom", "") Then

            ' A FlaRetira value of 1 emits the address as "retirada"; any other value, including
            ' the default 0, emits "entrega".
            If gFunMostra(rsQuery, "FlaRetira", 0) = 1 Then xmlNFe.WriteStartElement("retirada") Else xmlNFe.WriteStartElement("entrega")

            ' Uses the delivery document when it is not blank, and otherwise falls back to the
            ' main CodCgcCpf. The trimmed length decides the tag: more than 11 characters gives
            ' CNPJ (for example 14 digits), and 1 to 11 characters gives CPF. The string is
            ' written as read, without the Trim used for the length test.
            If Trim(gFunMostra(rsQuery, "CodCgcCpfEnt", "")) <> "" Then
                If Len(Trim(gFunMostra(rsQuery, "CodCgcCpfEnt", ""))) > 11 Then
                    xmlNFe.WriteStartElement("CNPJ") : xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpfEnt", "")) : xmlNFe.WriteEndElement()
                ElseIf Len(Trim(gFunMostra(rsQuery, "CodCgcCpfEnt", ""))) > 0 And Len(Trim(gFunMostra(rsQuery, "CodCgcCpfEnt", ""))) <= 11 Then
                    xmlNFe.WriteStartElement("CPF") : xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpfEnt", "")) : xmlNFe.WriteEndElement()
                End If
            Else
                ' When both documents are blank, neither branch matches and no CNPJ or CPF element
                ' is written.
                If Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) > 11 Then
                    xmlNFe.WriteStartElement("CNPJ") : xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpf", "")) : xmlNFe.WriteEndElement()
                ElseIf Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) > 0 And Len(Trim(gFunMostra(rsQuery, "CodCgcCpf", ""))) <= 11 Then
                    xmlNFe.WriteStartElement("CPF") : xmlNFe.WriteString(gFunMostra(rsQuery, "CodCgcCpf", "")) : xmlNFe.WriteEndElement()
                End If
            End If

            ' Joins the street type and street name, then trims. An empty EndLogEnt therefore
            ' leaves no leading space.
            xmlNFe.WriteStartElement("xLgr") : xmlNFe.WriteString(gFunRetHTML(Trim(gFunMostra(rsQuery, "EndLogEnt", "") + " " + gFunMostra(rsQuery, "EndNomEnt", "")))) : xmlNFe.WriteEndElement()

            ' When the number column is empty, neither nro nor xCpl is written.
            If gFunMostra(rsQuery, "EndNumEnt", "") <> "" Then
                Dim pnEndNumEnt As String = Trim(gFunMostra(rsQuery, "EndNumEnt", "")) : Dim vEndComEnt As String = ""
                ' Splits at the first space only: "120 BL 2" gives nro "120" and xCpl "BL 2". A
                ' value with no space stays whole, and xCpl is skipped.
                If InStr(pnEndNumEnt, " ") > 0 Then vEndComEnt = Mid(pnEndNumEnt, InStr(pnEndNumEnt, " ") + 1) : pnEndNumEnt = Mid(pnEndNumEnt, 1, InStr(pnEndNumEnt, " ") - 1)

                xmlNFe.WriteStartElement("nro") : xmlNFe.WriteString(gFunRetHTML(pnEndNumEnt)) : xmlNFe.WriteEndElement()
                If vEndComEnt <> "" Then xmlNFe.WriteStartElement("xCpl") : xmlNFe.WriteString(gFunRetHTML(vEndComEnt)) : xmlNFe.WriteEndElement()
            End If

            If gFunMostra(rsQuery, "EndBaiEnt", "") <> "" Then xmlNFe.WriteStartElement("xBairro") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "EndBaiEnt", ""))) : xmlNFe.WriteEndElement()

            ' The municipality code is written as read, without gFunRetHTML, just as the document
            ' numbers are.
            xmlNFe.WriteStartElement("cMun") : xmlNFe.WriteString(gFunMostra(rsQuery, "CodMunEnt", "")) : xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("xMun") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "EndCidEnt", ""))) : xmlNFe.WriteEndElement()
            xmlNFe.WriteStartElement("UF") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "EndUFEnt", ""))) : xmlNFe.WriteEndElement()

            xmlNFe.WriteEndElement() 'Retirada e Entrega
        End If

    End Sub

    ''' <summary>
    ''' Emits xPed and nItemPed as siblings with no wrapper element. The row's columns take priority
    ''' over the arguments passed in.
    ''' </summary>
    Public Sub gFunTransmiteNFE_nItem_xPed(ByVal vCodPedCli As String, ByVal vnItem As String, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("xPed")
        If gFunMostra(rsQuery, "xPed", "") <> "" Then xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "xPed", ""))) Else xmlNFe.WriteString(gFunRetHTML(vCodPedCli))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("nItemPed")
        ' Val turns "", "0" or non-numeric text into 0. In those cases the trimmed vnItem argument
        ' is written instead of the column.
        If Val(gFunMostra(rsQuery, "nItemPed", "")) <> 0 Then xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "nItemPed", ""))) Else xmlNFe.WriteString(gFunRetHTML(Trim(vnItem)))
        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Builds one DI with a single adi child from the current row. Element order follows the write
    ''' order: dates, then the version-dependent fields, then cExportador, then adi.
    ''' </summary>
    Public Sub gFunTransmiteNFE_nItem_DI(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("DI") 'DI
        xmlNFe.WriteStartElement("nDI") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "ImpNumDI", ""))) : xmlNFe.WriteEndElement()
        ' Both DI dates are formatted as yyyy-MM-dd, so whatever gFunMostra returns is passed
        ' through Format with that pattern.
        xmlNFe.WriteStartElement("dDI") : xmlNFe.WriteString(Format(gFunMostra(rsQuery, "ImpDtaDI", ""), "yyyy-MM-dd")) : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("xLocDesemb") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "ImpLocDes", ""))) : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("UFDesemb") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "ImpUFDes", ""))) : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("dDesemb") : xmlNFe.WriteString(Format(gFunMostra(rsQuery, "ImpDtaDes", ""), "yyyy-MM-dd")) : xmlNFe.WriteEndElement()
        ' Transport mode and intermediation fields are written only for versions 3.10 and 4.00.
        ' Other versions go straight from dDesemb to cExportador.
        If mnVersao = "3.10" Or mnVersao = "4.00" Then

            xmlNFe.WriteStartElement("tpViaTransp") : xmlNFe.WriteString(gFunRetHTML(Trim(gFunMostra(rsQuery, "ImptpViaTransp", "")))) : xmlNFe.WriteEndElement()

            ' vAFRMM is added only when the transport mode column equals "1".
            If gFunMostra(rsQuery, "ImptpViaTransp", "") = "1" Then
                xmlNFe.WriteStartElement("vAFRMM") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "ImpvAFRMM", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement()
            End If

            xmlNFe.WriteStartElement("tpIntermedio") : xmlNFe.WriteString(gFunRetHTML(Trim(gFunMostra(rsQuery, "ImptpIntermedio", "")))) : xmlNFe.WriteEndElement()

            ' The acquirer CNPJ and UFTerceiro are required only for intermediation types "2" and
            ' "3". For any other type, only tpIntermedio is written.
            If gFunMostra(rsQuery, "ImptpIntermedio", "") = "2" Or gFunMostra(rsQuery, "ImptpIntermedio", "") = "3" Then
                xmlNFe.WriteStartElement("CNPJ") : xmlNFe.WriteString(gFunRetHTML(Trim(gFunMostra(rsQuery, "ImpCNPJAdqui", "")))) : xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("UFTerceiro") : xmlNFe.WriteString(gFunRetHTML(Trim(gFunMostra(rsQuery, "ImpUFTerceiro", "")))) : xmlNFe.WriteEndElement()
            End If

        End If

        xmlNFe.WriteStartElement("cExportador") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "ImpCodExp", ""))) : xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("adi") 'adi
        ' Passing the value through Val and then Trim drops leading zeros and non-numeric text:
        ' "003" becomes "3", and "abc" becomes "0". The same applies to nSeqAdic.
        xmlNFe.WriteStartElement("nAdicao") : xmlNFe.WriteString(gFunRetHTML(Trim(Val(gFunMostra(rsQuery, "ImpNumAdi", ""))))) : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("nSeqAdic") : xmlNFe.WriteString(gFunRetHTML(Trim(Val(gFunMostra(rsQuery, "ImpNumSeq", ""))))) : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("cFabricante") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "ImpCodFab", ""))) : xmlNFe.WriteEndElement()
        ' The discount element is omitted when the value is zero.
        If gFunMostra(rsQuery, "ImpDesDI", 0) <> 0 Then
            xmlNFe.WriteStartElement("vDescDI") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "ImpDesDI", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement()
        End If
        xmlNFe.WriteEndElement() 'adi
        xmlNFe.WriteEndElement() 'DI

    End Sub

    ''' <summary>
    ''' UFCons comes from the argument, not from the row. The product code and description come from
    ''' the row.
    ''' </summary>
    Public Sub gFunTransmiteNFE_nItem_comb(ByVal vUFCons As String, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("comb") 'prod COMB
        xmlNFe.WriteStartElement("cProdANP") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "CodANP", ""))) : xmlNFe.WriteEndElement() 'comb
        xmlNFe.WriteStartElement("descANP") : xmlNFe.WriteString(gFunRetHTML(gFunMostra(rsQuery, "descANP", ""))) : xmlNFe.WriteEndElement() 'comb
        xmlNFe.WriteStartElement("UFCons") : xmlNFe.WriteString(gFunRetHTML(vUFCons)) : xmlNFe.WriteEndElement() 'comb
        xmlNFe.WriteEndElement() 'prod COMB

    End Sub

    ''' <summary>
    ''' Writes ICMS00 with the fixed CST "00" and modBC "3", using the row's base and rate.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS00(ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        xmlNFe.WriteStartElement("ICMS00")
        ' Origin is the first character of SitTrib when its trimmed length is 3; for example,
        ' "100" gives "1". Any other length writes "0".
        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then xmlNFe.WriteStartElement("orig") : xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1)) : xmlNFe.WriteEndElement() Else xmlNFe.WriteStartElement("orig") : xmlNFe.WriteString("0") : xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CST") : xmlNFe.WriteString("00") : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("modBC") : xmlNFe.WriteString("3") : xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vBC") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement()

        ' When gParNfeDecICMS is 0, the rate goes through gFunStr. Otherwise it is fixed to two
        ' decimals with a dot.
        xmlNFe.WriteStartElement("pICMS") : If gParNfeDecICMS = 0 Then xmlNFe.WriteString(gFunStr(gFunMostra(rsQuery, "PerIcms", 0))) Else xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "PerIcms", 0), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMS")
        ' A zero rate with a nonzero stored VlrIcms writes the stored amount. Otherwise the amount
        ' is computed as base times rate over 100, rounded to 2 places; for example, 1000 at 18
        ' gives 180.00. Math.Round's default rounds midpoints to even.
        If gFunMostra(rsQuery, "PerIcms", 0) = 0 And gFunMostra(rsQuery, "VlrIcms", 0) <> 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(gFunMostra(rsQuery, "vlrBase", 0) * gFunMostra(rsQuery, "PerIcms", 0) / 100, 2), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        If mnVersao = "4.00" Then
            ' For version 4.00, FCP is written only when pFCP is positive and vBCUFDest is zero.
            ' vFCP is taken from the row, not computed.
            If gFunMostra(rsQuery, "pFCP", 0) > 0 And gFunMostra(rsQuery, "vBCUFDest", 0) = 0 Then
                xmlNFe.WriteStartElement("pFCP") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pFCP", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vFCP") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCP", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement()
            End If
        End If

        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' vAliICMSNF is the fallback ST rate, used when the row's AliICMSEst is zero.
    ''' </summary>
    Public Sub gFunTransmiteNFE_ICMS10(ByVal vAliICMSNF As Single, ByRef xmlNFe As System.Xml.XmlWriter, ByRef rsQuery As SqlClient.SqlDataReader)

        Dim vVlrICMS As Single = 0

        xmlNFe.WriteStartElement("ICMS10")
        If Len(Trim(gFunMostra(rsQuery, "SitTrib", ""))) = 3 Then xmlNFe.WriteStartElement("orig") : xmlNFe.WriteString(Mid(gFunMostra(rsQuery, "SitTrib", ""), 1, 1)) : xmlNFe.WriteEndElement() Else xmlNFe.WriteStartElement("orig") : xmlNFe.WriteString("0") : xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("CST") : xmlNFe.WriteString("10") : xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("modBC") : xmlNFe.WriteString("3") : xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vBC") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrBase", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("pICMS")

        Dim vPerICMS As Single = 0
        ' A nonzero AliICMSOut overrides PerIcms. The chosen rate feeds both pICMS and the vICMS
        ' calculation below.
        If gFunMostra(rsQuery, "AliICMSOut", 0) = 0 Then
            vPerICMS = gFunMostra(rsQuery, "PerIcms", 0)
        Else
            vPerICMS = gFunMostra(rsQuery, "AliICMSOut", 0)
        End If

        If gParNfeDecICMS = 0 Then xmlNFe.WriteString(gFunStr(vPerICMS)) Else xmlNFe.WriteString(gFunStrSubstitui(Format(vPerICMS, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()

        xmlNFe.WriteStartElement("vICMS")
        ' Uses the same fallback as ICMS00, but tests the chosen rate: for example, base 500 at
        ' rate 12 gives 60.00.
        If (vPerICMS = 0 And gFunMostra(rsQuery, "VlrIcms", 0) <> 0) Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrIcms", 0), "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(Math.Round(gFunMostra(rsQuery, "vlrBase", 0) * vPerICMS / 100, 2), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()

        ' A nonzero MVA writes modBCST "4" followed by pMVAST. Otherwise modBCST is "3", and
        ' pMVAST is omitted entirely.
        If gFunMostra(rsQuery, "VlrMVA", 0) <> 0 Then
            xmlNFe.WriteStartElement("modBCST") : xmlNFe.WriteString("4") : xmlNFe.WriteEndElement() 'modBCST
            xmlNFe.WriteStartElement("pMVAST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrMVA", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'pMVAST
        Else
            xmlNFe.WriteStartElement("modBCST") : xmlNFe.WriteString("3") : xmlNFe.WriteEndElement() 'modBCST
        End If

        ' The ST base reduction element appears only when its value is nonzero.
        If gFunMostra(rsQuery, "pRedBCST", 0) <> 0 Then
            xmlNFe.WriteStartElement("pRedBCST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pRedBCST", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'pRedBCST
        End If

        ' The ST base and the ST amount at vICMSST are read from the row as stored; this sub does
        ' not recompute them from the MVA or the rate.
        xmlNFe.WriteStartElement("vBCST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "VlrBaseSub", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'vBCST

        xmlNFe.WriteStartElement("pICMSST")
        ' A zero AliICMSEst falls back to the vAliICMSNF argument; for example, an argument of 18
        ' writes "18.00".
        If gFunMostra(rsQuery, "AliICMSEst", 0) = 0 Then
            xmlNFe.WriteString(gFunStrSubstitui(Format(vAliICMSNF, "0.00"), ",", "."))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "AliICMSEst", 0), "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement() 'pICMSST

        xmlNFe.WriteStartElement("vICMSST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vlrICMSSub", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'vICMSST

        If mnVersao = "4.00" Then
            ' For version 4.00, the three FCP ST elements are written together, only when pFCPST
            ' is positive. Their base and amount come straight from the row.
            If gFunMostra(rsQuery, "pFCPST", 0) > 0 Then
                xmlNFe.WriteStartElement("vBCFCPST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vBCFCPST", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'vBCFCPST
                xmlNFe.WriteStartElement("pFCPST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "pFCPST", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'pFCPST
                xmlNFe.WriteStartElement("vFCPST") : xmlNFe.WriteString(gFunStrSubstitui(Format(gFunMostra(rsQuery, "vFCPST", 0), "0.00"), ",", ".")) : xmlNFe.WriteEndElement() 'vFCPST
            End If
        End If

        xmlNFe.WriteEndElement() 'ICMS

    End Sub

End Class
