' Builds the tax element groups of an electronic consumer invoice item, normalises stored tax
' situation codes, and finds the XML or PDF file saved for a sale. The two path functions
' overwrite the shared company and connection globals, open the database, read the access key of
' the sale row given by SeqReg, close the connection, and return the expected file path only when
' Dir finds that file. The XML variant passes the path to mSubCriaXMLAut before that check. Each
' gFunTransmiteNFCe_* sub writes one complete element group into an XmlWriter the caller has
' already placed at the right parent, so the caller decides their order. The last three functions
' hash text to lowercase hex, hex-encode a string, and decompress a GZip file; with Option Compare
' Text, every string comparison here ignores case.
Option Compare Text

Imports System.Xml
Imports System.IO
Imports System.Data
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data.SqlClient
Imports System.Text.UnicodeEncoding
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.FileSystem
Imports System.Security.Cryptography.Xml
Imports System.Math
Imports System.Net.Mail

Partial Public Class modEnvia

    ''' <summary>
    ''' Returns the path &lt;Path&gt;\Autorizados\&lt;key&gt;-nfe.xml for sale row vSeqReg, or ""
    ''' when no row or no file is found. No return type is declared, so the function returns Object.
    ''' The globals are overwritten on every call, so code that runs afterwards sees this company
    ''' and these credentials.
    ''' </summary>
    Function gFunPegaPath(vServer As String, vDataBase As String, vLogin As String, vSenha As String, vSeqReg As Integer, Optional vSeqEmp As Integer = 1, Optional vSeqEmp_loja As Integer = 0)

        ' A nonzero store number takes priority over vSeqEmp. For example, vSeqEmp = 1 and
        ' vSeqEmp_loja = 3 give gnSeqEmp = 3, while vSeqEmp_loja = 0 gives 1.
        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        ' These are assigned before gSubAbreDatabase runs, so the connection opened below uses
        ' this call's server, database and login.
        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        Dim vPathExe As String = My.Application.Info.DirectoryPath
        ' The "Path" setting is read for gnSeqEmp, so the company choice above must come first.
        ' The second argument is the fallback folder passed to the lookup.
        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)

        '''Abre Banco'''
        gSubAbreDatabase()
        '''''''''''''''''

        Dim RdoAux As SqlDataReader = Nothing
        Dim vSql As String
        Dim vChave As String = ""
        Dim vNomeXML As String = ""

        ' vSeqReg is an Integer, so Trim turns it into its plain digits. For example, 42 gives the
        ' condition A.SeqReg = 42.
        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   " & "A.CodNot, "
        vSql = vSql & "   " & "A.ChaveAcesso "
        vSql = vSql & "FROM "
        vSql = vSql & "   " & "StMovNotaVda A "
        vSql = vSql & "WHERE "
        vSql = vSql & "   " & "A.SeqReg = " & Trim(vSeqReg) & " "

        If gSubOpenDynaset(gDbSys, vSql, RdoAux) Then
            ' Only the first matching row is read. If no row matches, vNomeXML stays "" and the
            ' function returns "" without creating a file.
            If RdoAux.Read Then
                vChave = gFunMostra(RdoAux, "ChaveAcesso", "")
                ' The file name is the trimmed access key followed by -nfe.xml, so a key K gives
                ' K-nfe.xml.
                vNomeXML = Trim(gFunMostra(RdoAux, "ChaveAcesso", "")) & "-nfe.xml"
            End If
            RdoAux.Close()
        End If

        If vNomeXML <> "" Then
            ' The file is produced here, before the existence check below. A path is only returned
            ' when a file is present at that location after this call.
            mSubCriaXMLAut(vSeqReg, vPath & "\Autorizados\" & vNomeXML)
        End If

        ' The connection is closed on both outcomes. The final check uses Dir, which returns ""
        ' when no file matches.
        gDbSys.Close()

        If vNomeXML <> "" AndAlso Dir(vPath & "\Autorizados\" & vNomeXML) <> "" Then
            Return vPath & "\Autorizados\" & vNomeXML
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Does the same lookup as gFunPegaPath but only checks for
    ''' &lt;Path&gt;\PDF\&lt;key&gt;-nfe.PDF. Nothing is created here, so "" means either no
    ''' matching row or no PDF on disk yet.
    ''' </summary>
    Function gFunPegaPathPDF(vServer As String, vDataBase As String, vLogin As String, vSenha As String, vSeqReg As Integer, Optional vSeqEmp As Integer = 1, Optional vSeqEmp_loja As Integer = 0)

        If vSeqEmp_loja = 0 Then
            gnSeqEmp = vSeqEmp
        Else
            gnSeqEmp = vSeqEmp_loja
        End If

        gsUserId = vLogin
        gServerName = vServer
        gsSenhaUsuario = vSenha
        gDtabaseName = vDataBase

        Dim vPathExe As String = My.Application.Info.DirectoryPath
        Dim vPath As String = gFunPegaRegistro("Path", "C:\ValvoRio", gnSeqEmp)

        '''Abre Banco'''
        gSubAbreDatabase()
        '''''''''''''''''

        Dim RdoAux As SqlDataReader = Nothing
        Dim vSql As String
        Dim vChave As String = ""
        Dim vNomeXML As String = ""

        vSql = ""
        vSql = vSql & "SELECT "
        vSql = vSql & "   " & "A.CodNot, "
        vSql = vSql & "   " & "A.ChaveAcesso "
        vSql = vSql & "FROM "
        vSql = vSql & "   " & "StMovNotaVda A "
        vSql = vSql & "WHERE "
        vSql = vSql & "   " & "A.SeqReg = " & Trim(vSeqReg) & " "

        If gSubOpenDynaset(gDbSys, vSql, RdoAux) Then
            If RdoAux.Read Then
                vChave = gFunMostra(RdoAux, "ChaveAcesso", "")
                vNomeXML = Trim(gFunMostra(RdoAux, "ChaveAcesso", "")) & "-nfe.PDF"
            End If
            RdoAux.Close()
        End If

        ' Closed before the file check, which does not need the database.
        gDbSys.Close()

        If vNomeXML <> "" AndAlso Dir(vPath & "\PDF\" & vNomeXML) <> "" Then
            Return vPath & "\PDF\" & vNomeXML
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Reduces a stored CST by branch order. "01" becomes "10". "0", "00" and "" become "00". A
    ''' three-character code keeps its last two characters, so "060" gives "60". A two-character
    ''' code is kept as is. A four-character code keeps its last three, so "0102" gives "102". Any
    ''' other length returns "".
    ''' </summary>
    Function mFunGetCST(vCodCST As String)

        mFunGetCST = ""

        If vCodCST = "01" Then
            mFunGetCST = "10"
        ElseIf vCodCST = "00" Or vCodCST = "0" Or vCodCST = "" Then
            mFunGetCST = "00"
        ElseIf Len(vCodCST) = 3 Then
            mFunGetCST = Right(vCodCST, 2)
        ElseIf Len(vCodCST) = 2 Then
            mFunGetCST = vCodCST
        ElseIf Len(vCodCST) = 4 Then
            mFunGetCST = Right(vCodCST, 3)
        End If

    End Function

    ''' <summary>
    ''' Uses the trimmed length to choose a Mid extract. Three characters drop the first, so "060"
    ''' gives "60". Four characters drop the first, so "0102" gives "102". Any other length, blank
    ''' included, gives "00". The function name serves as the working variable until it is returned.
    ''' </summary>
    Function mFunVerificaCST_CSSOSN(vCodCST) As String

        If Len(Trim(vCodCST)) = 2 Then
            mFunVerificaCST_CSSOSN = Trim(vCodCST)
        ElseIf Len(Trim(vCodCST)) = 3 Then
            mFunVerificaCST_CSSOSN = Mid(vCodCST, 2, 2)
        ElseIf Len(Trim(vCodCST)) = 4 Then
            mFunVerificaCST_CSSOSN = Mid(vCodCST, 2, 3)
        Else
            mFunVerificaCST_CSSOSN = "00"
        End If

        ' When mnFlaSN is set, the two-digit code is mapped to a three-digit CSOSN, and mnFlaCreSN
        ' chooses the credit variant. For example, "20" gives "101" when mnFlaCreSN is set and
        ' "102" when it is not, while "60" always gives "500".
        If mnFlaSN Then

            If mFunVerificaCST_CSSOSN = "00" Then
                mFunVerificaCST_CSSOSN = IIf(mnFlaCreSN, "101", "102")
            ElseIf mFunVerificaCST_CSSOSN = "10" Then
                mFunVerificaCST_CSSOSN = IIf(mnFlaCreSN, "201", "202")
            ElseIf mFunVerificaCST_CSSOSN = "20" Then
                mFunVerificaCST_CSSOSN = IIf(mnFlaCreSN, "101", "102")
            ElseIf mFunVerificaCST_CSSOSN = "30" Then
                mFunVerificaCST_CSSOSN = "300"
            ElseIf mFunVerificaCST_CSSOSN = "40" Then
                mFunVerificaCST_CSSOSN = "400"
            ElseIf mFunVerificaCST_CSSOSN = "41" Then
                mFunVerificaCST_CSSOSN = "400"
            ElseIf mFunVerificaCST_CSSOSN = "50" Then
                mFunVerificaCST_CSSOSN = "400"
            ElseIf mFunVerificaCST_CSSOSN = "51" Then
                mFunVerificaCST_CSSOSN = "400"
            ElseIf mFunVerificaCST_CSSOSN = "60" Then
                mFunVerificaCST_CSSOSN = "500"
            ElseIf mFunVerificaCST_CSSOSN = "70" Then
                mFunVerificaCST_CSSOSN = IIf(mnFlaCreSN, "101", "102")
            ElseIf mFunVerificaCST_CSSOSN = "90" Then
                mFunVerificaCST_CSSOSN = "900"
            ElseIf Len(mFunVerificaCST_CSSOSN) = 2 Then
                mFunVerificaCST_CSSOSN = IIf(mnFlaCreSN, "101", "102")
            End If

            Return mFunVerificaCST_CSSOSN

        Else '''Regime Normal de Icms

            ' Without mnFlaSN, codes collapse onto a smaller set: 10 and 70 become 00, 30 becomes
            ' 40, and 50 and 51 become 41. Unlisted codes, including three-digit ones, are
            ' returned unchanged.
            If mFunVerificaCST_CSSOSN = "00" Then
                mFunVerificaCST_CSSOSN = "00"
            ElseIf mFunVerificaCST_CSSOSN = "10" Then
                mFunVerificaCST_CSSOSN = "00"
            ElseIf mFunVerificaCST_CSSOSN = "20" Then
                mFunVerificaCST_CSSOSN = "20"
            ElseIf mFunVerificaCST_CSSOSN = "30" Then
                mFunVerificaCST_CSSOSN = "40"
            ElseIf mFunVerificaCST_CSSOSN = "40" Then
                mFunVerificaCST_CSSOSN = "40"
            ElseIf mFunVerificaCST_CSSOSN = "41" Then
                mFunVerificaCST_CSSOSN = "41"
            ElseIf mFunVerificaCST_CSSOSN = "50" Then
                mFunVerificaCST_CSSOSN = "41"
            ElseIf mFunVerificaCST_CSSOSN = "51" Then
                mFunVerificaCST_CSSOSN = "41"
            ElseIf mFunVerificaCST_CSSOSN = "60" Then
                mFunVerificaCST_CSSOSN = "60"
            ElseIf mFunVerificaCST_CSSOSN = "70" Then
                mFunVerificaCST_CSSOSN = "00"
            ElseIf mFunVerificaCST_CSSOSN = "90" Then
                mFunVerificaCST_CSSOSN = "90"
            ElseIf mFunVerificaCST_CSSOSN = "" Then
                mFunVerificaCST_CSSOSN = "00"
            End If

            Return mFunVerificaCST_CSSOSN

        End If


    End Function

    '''''''''''''''''''''''''''''''''' NFC-e ''''''''''''''''''''''''''''''''''''''
    Sub gFunTransmiteNFCe_ICMS00(ByRef xmlNFe As XmlWriter, vCodOri As String, vVlrBase As Decimal, vPerIcms As Decimal)
        ' Writes a complete ICMS00 group with fixed CST 00 and modBC 3, then closes it. The writer
        ' ends at the same depth it started. Amounts are formatted with two decimals, and any
        ' comma is replaced by a dot so the output does not depend on the culture's decimal
        ' separator.
        xmlNFe.WriteStartElement("ICMS00")
        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(vCodOri)
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("CST")
        xmlNFe.WriteString("00")
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("modBC")
        xmlNFe.WriteString("3")
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vBC")
        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrBase, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("pICMS")
        ' When gParNfeDecICMS is 0, the rate goes through gFunStr. Any other value forces the
        ' two-decimal, dot-separated form.
        If gParNfeDecICMS = 0 Then
            xmlNFe.WriteString(gFunStr(vPerIcms))
        Else
            xmlNFe.WriteString(gFunStrSubstitui(Format(vPerIcms, "0.00"), ",", "."))
        End If
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vICMS")
        ' The tax is computed from base and rate, then rounded to cents. For example, base 10.55
        ' at 7 gives 0.7385, which becomes 0.74. Math.Round rounds exact halves to even, so 0.125
        ' would give 0.12.
        xmlNFe.WriteString(gFunStrSubstitui(Format(Round(((vVlrBase * vPerIcms) / 100), 2), "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes only origin and CST 60; the group carries no base or value fields.
    ''' </summary>
    Sub gFunTransmiteNFCe_ICMS60(ByRef xmlNFe As XmlWriter, vCodOri As String)
        xmlNFe.WriteStartElement("ICMS60")
        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(vCodOri)
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("CST")
        xmlNFe.WriteString("60")
        xmlNFe.WriteEndElement()
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes CSOSN 101 with the credit rate and credit amount exactly as passed. No amount is
    ''' computed here, so the caller must supply vVlrIcmsCreSN already derived.
    ''' </summary>
    Sub gFunTransmiteNFCe_ICMS101(ByRef xmlNFe As XmlWriter, vCodOri As String, vAliCreSN As Decimal, vVlrIcmsCreSN As Decimal)
        xmlNFe.WriteStartElement("ICMSSN101")
        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(vCodOri)
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString("101")
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("pCredSN")
        xmlNFe.WriteString(gFunStrSubstitui(Format(vAliCreSN, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("vCredICMSSN")
        xmlNFe.WriteString(gFunStrSubstitui(Format(vVlrIcmsCreSN, "0.00"), ",", "."))
        xmlNFe.WriteEndElement()
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The element is always ICMSSN102, but the CSOSN text comes from vCST. One writer therefore
    ''' serves whatever code the caller maps to this group.
    ''' </summary>
    Sub gFunTransmiteNFCe_ICMS102(ByRef xmlNFe As XmlWriter, vCodOri As String, vCST As String)
        xmlNFe.WriteStartElement("ICMSSN102")
        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(vCodOri)
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString(vCST)
        xmlNFe.WriteEndElement()
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes CSOSN 500 with origin only.
    ''' </summary>
    Sub gFunTransmiteNFCe_ICMS500(ByRef xmlNFe As XmlWriter, vCodOri As String)
        xmlNFe.WriteStartElement("ICMSSN500")
        xmlNFe.WriteStartElement("orig")
        xmlNFe.WriteString(vCodOri)
        xmlNFe.WriteEndElement()
        xmlNFe.WriteStartElement("CSOSN")
        xmlNFe.WriteString("500")
        xmlNFe.WriteEndElement()
        xmlNFe.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes the item's PIS group using sentinel rates. vAliPISClaFis is tested first and vAliPIS
    ''' second. For each: 0 gives CST 07, -4 to -9 give that CST number, -98 or -49 give CST 98 with
    ''' zeroed fields, and positive values give CST 01 with a computed tax. Only the CST 01 branch
    ''' adds to vVlrPIS, which the caller accumulates across items by reference.
    ''' </summary>
    Sub gFunTransmiteNFCe_nItem_PIS(ByRef vAliPIS As Single, ByRef vVlrPIS As Single, ByRef vAliPISClaFis As Single, ByRef vFlaVenda As Boolean, ByRef vfinNFe As String, vValorBase As Decimal, ByRef xmlNFe As XmlWriter)

        xmlNFe.WriteStartElement("PIS")

        ' Non-sales, and documents whose vfinNFe is "2", skip all rate logic and get the plain CST
        ' 07 group in the final Else.
        If vFlaVenda And vfinNFe <> "2" Then
            If vAliPISClaFis = 0 Then
                xmlNFe.WriteStartElement("PISNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("07")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliPISClaFis = -4 Or vAliPISClaFis = -5 Or vAliPISClaFis = -6 Or vAliPISClaFis = -7 Or vAliPISClaFis = -8 Or vAliPISClaFis = -9 Then
                xmlNFe.WriteStartElement("PISNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString(Format(-vAliPISClaFis, "00"))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliPISClaFis = -98 Or vAliPISClaFis = -49 Then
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
            ElseIf vAliPIS = 0 Then
                xmlNFe.WriteStartElement("PISNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("07")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliPIS = -4 Or vAliPIS = -5 Or vAliPIS = -6 Or vAliPIS = -7 Or vAliPIS = -8 Or vAliPIS = -9 Then
                xmlNFe.WriteStartElement("PISNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString(Format(-vAliPIS, "00"))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliPIS = -98 Or vAliPIS = -49 Then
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
            ElseIf (vAliPIS > 0 Or vAliPISClaFis > 0) Then
                xmlNFe.WriteStartElement("PISAliq")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("01")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vBC")
                xmlNFe.WriteString(gFunStrSubstitui(Format(vValorBase, "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                ''Calculando Pis''
                Dim vValPIS As Decimal
                ' A classification rate of -1 means the product rate is used; any other value uses
                ' the classification rate itself. For example, base 100.00 at 1.65 writes vPIS
                ' 1.65 and adds 1.65 to vVlrPIS.
                If vAliPISClaFis = -1 Then
                    vValPIS = Round((vValorBase * CDec(vAliPIS)) / 100, 2)
                    xmlNFe.WriteStartElement("pPIS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vAliPIS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteStartElement("vPIS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vValPIS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    ' This closes PISAliq. The outer PIS element is closed once, at the end of the
                    ' sub.
                    xmlNFe.WriteEndElement()
                    vVlrPIS += CSng(vValPIS)
                Else
                    vValPIS = Round((vValorBase * CDec(vAliPISClaFis)) / 100, 2)
                    xmlNFe.WriteStartElement("pPIS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vAliPISClaFis, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteStartElement("vPIS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vValPIS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                    vVlrPIS += CSng(vValPIS)
                End If
            Else
                ' Remaining combinations, such as a rate of -2, depend on mnFlaSN. When it is set,
                ' the group is CST 99 with zero quantity fields; when it is not, the group is CST
                ' 07.
                If mnFlaSN Then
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
                Else
                    xmlNFe.WriteStartElement("PISNT")
                    xmlNFe.WriteStartElement("CST")
                    xmlNFe.WriteString("07")
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                End If
            End If
        Else
            xmlNFe.WriteStartElement("PISNT")
            xmlNFe.WriteStartElement("CST")
            xmlNFe.WriteString("07")
            xmlNFe.WriteEndElement()
            xmlNFe.WriteEndElement()
        End If

        ' Closes PIS on every branch, so each call leaves the writer at the depth where it
        ' started.
        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Mirrors the PIS writer using COFINS element names and the vAliCOFINSClaFis and vAliCOFINS
    ''' pair. A change to the sentinel codes must be made in both subs to keep the two groups
    ''' consistent.
    ''' </summary>
    Sub gFunTransmiteNFCe_nItem_COFINS(ByRef vAliCOFINS As Single, ByRef vVlrCOFINS As Single, ByRef vAliCOFINSClaFis As Single, ByRef vFlaVenda As Boolean, ByRef vfinNFe As String, vValorBase As Decimal, ByRef xmlNFe As XmlWriter)

        xmlNFe.WriteStartElement("COFINS")

        ' A non-sale, or a vfinNFe of "2", always produces COFINSNT with CST 07.
        If vFlaVenda And vfinNFe <> "2" Then

            If vAliCOFINSClaFis = 0 Then
                xmlNFe.WriteStartElement("COFINSNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("07")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliCOFINSClaFis = -4 Or vAliCOFINSClaFis = -5 Or vAliCOFINSClaFis = -6 Or vAliCOFINSClaFis = -7 Or vAliCOFINSClaFis = -8 Or vAliCOFINSClaFis = -9 Then
                xmlNFe.WriteStartElement("COFINSNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString(Format(-vAliCOFINSClaFis, "00"))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliCOFINSClaFis = -98 Or vAliCOFINSClaFis = -49 Then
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
            ElseIf vAliCOFINS = 0 Then
                xmlNFe.WriteStartElement("COFINSNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("07")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliCOFINS = -4 Or vAliCOFINS = -5 Or vAliCOFINS = -6 Or vAliCOFINS = -7 Or vAliCOFINS = -8 Or vAliCOFINS = -9 Then
                xmlNFe.WriteStartElement("COFINSNT")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString(Format(-vAliCOFINS, "00"))
                xmlNFe.WriteEndElement()
                xmlNFe.WriteEndElement()
            ElseIf vAliCOFINS = -98 Or vAliCOFINS = -49 Then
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
            ElseIf (vAliCOFINS > 0 Or vAliCOFINSClaFis > 0) Then
                xmlNFe.WriteStartElement("COFINSAliq")
                xmlNFe.WriteStartElement("CST")
                xmlNFe.WriteString("01")
                xmlNFe.WriteEndElement()
                xmlNFe.WriteStartElement("vBC")
                xmlNFe.WriteString(gFunStrSubstitui(Format(vValorBase, "0.00"), ",", "."))
                xmlNFe.WriteEndElement()

                ''Calculando COFINS''
                Dim vValCOFINS As Decimal
                ' A classification rate of -1 selects the product rate. For example, base 200.00
                ' at 7.60 writes vCOFINS 15.20 and adds 15.20 to vVlrCOFINS.
                If vAliCOFINSClaFis = -1 Then
                    vValCOFINS = Round((vValorBase * CDec(vAliCOFINS)) / 100, 2)
                    xmlNFe.WriteStartElement("pCOFINS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vAliCOFINS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteStartElement("vCOFINS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vValCOFINS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                    vVlrCOFINS += CSng(vValCOFINS)
                Else
                    vValCOFINS = Round((vValorBase * CDec(vAliCOFINSClaFis)) / 100, 2)
                    xmlNFe.WriteStartElement("pCOFINS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vAliCOFINSClaFis, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteStartElement("vCOFINS")
                    xmlNFe.WriteString(gFunStrSubstitui(Format(vValCOFINS, "0.00"), ",", "."))
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                    vVlrCOFINS += CSng(vValCOFINS)
                End If
            Else
                ' The unmatched-rate fallback depends on mnFlaSN, the same way as in the PIS
                ' writer.
                If mnFlaSN Then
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
                Else
                    xmlNFe.WriteStartElement("COFINSNT")
                    xmlNFe.WriteStartElement("CST")
                    xmlNFe.WriteString("07")
                    xmlNFe.WriteEndElement()
                    xmlNFe.WriteEndElement()
                End If
            End If
        Else
            xmlNFe.WriteStartElement("COFINSNT")
            xmlNFe.WriteStartElement("CST")
            xmlNFe.WriteString("07")
            xmlNFe.WriteEndElement()
            xmlNFe.WriteEndElement()
        End If

        ' Closes COFINS on every path, so the writer depth is unchanged after the call.
        xmlNFe.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Hashes the ASCII bytes of vTexto with SHA-1 and returns 40 lowercase hex characters. ASCII
    ''' encoding turns any non-ASCII character into "?" before hashing.
    ''' </summary>
    Function EncriptSha1(vTexto As String) As String

        Dim SHA1 As SHA1CryptoServiceProvider
        SHA1 = New SHA1CryptoServiceProvider

        Dim bytes As Byte() = Encoding.ASCII.GetBytes(vTexto)
        bytes = SHA1.ComputeHash(bytes)

        EncriptSha1 = ""

        ' x2 gives two lowercase digits per byte, so a byte of 10 becomes "0a".
        For Each bI As Byte In bytes
            EncriptSha1 += bI.ToString("x2")
        Next

    End Function

    ''' <summary>
    ''' Hex-encodes the Asc code of each character, in lowercase, with a leading zero added when
    ''' only one digit is produced. For example, "A" gives "41", a tab gives "09", and an empty
    ''' string gives "".
    ''' </summary>
    Function ConvHex(vPalavra As String) As String

        ConvHex = ""
        For vInd As Integer = 1 To Len(vPalavra)
            If Len(Hex(Asc(Mid(vPalavra, vInd, 1)))) = 1 Then
                ConvHex = ConvHex & "0" & Hex(Asc(Mid(vPalavra, vInd, 1))).ToLower
            Else
                ConvHex = ConvHex & Hex(Asc(Mid(vPalavra, vInd, 1))).ToLower
            End If
        Next

    End Function

    ''' <summary>
    ''' Decompresses the GZip file sourceFile into destFile. destFile is created or truncated before
    ''' the source is opened, so a failure to open the source still leaves an empty destination.
    ''' </summary>
    Sub DecompressFile(sourceFile As String, destFile As String)
        Dim foutstream As New FileStream(destFile, FileMode.Create, FileAccess.Write, FileShare.Read)
        Dim finstream As FileStream = Nothing
        Dim zipstream As System.IO.Compression.GZipStream = Nothing
        Try
        finstream = New FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
        zipstream = New System.IO.Compression.GZipStream(finstream, System.IO.Compression.CompressionMode.Decompress)
        Dim size As Integer
        Const BufSize As Integer = 10000
        ' The bound 10000 is the upper index, so the buffer holds 10001 bytes, and buffer.Length
        ' reads that full size.
        Dim buffer(BufSize) As Byte
        size = zipstream.Read(buffer, 0, buffer.Length)
        ' Read returns 0 only at the end of the stream. Each shorter read is written using its
        ' actual size.
        Do Until (size = 0)
            foutstream.Write(buffer, 0, size)
            size = zipstream.Read(buffer, 0, buffer.Length)
        Loop
        Finally
        ' Closing the GZip stream also closes finstream, so the later Close on finstream has no
        ' further effect.
        If zipstream IsNot Nothing Then zipstream.Close()
        foutstream.Close()
        If finstream IsNot Nothing Then finstream.Close()
        End Try
    End Sub

End Class
