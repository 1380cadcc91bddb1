' Stand-in for the tax authority's (SEFAZ) web services: the checks on what it receives — the XML
' signature of an Id-referenced element (infNFe, infEvento, infInut) verified with the certificate in
' its KeyInfo, and the access key (check digit, and its parts against the note's fields).
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

Public Module Confere
   Const DSIG = "http://www.w3.org/2000/09/xmldsig#"

   ' "" when the Signature beside vInf references vInf's Id and verifies with its own certificate;
   ' else the rejection "cStat|xMotivo". vDigVal gets the reference's digest.
   Function Assinatura(vInf As XmlElement, ByRef vDigVal As String) As String
      vDigVal = ""
      Dim vSig As XmlElement = Nothing
      For Each n As XmlNode In vInf.ParentNode.ChildNodes
         If n.NodeType = XmlNodeType.Element AndAlso n.LocalName = "Signature" AndAlso n.NamespaceURI = DSIG Then vSig = n
      Next
      If vSig Is Nothing Then Return "298|Rejeição: Assinatura difere do padrão do Sistema"
      Try
         Dim vAss As New SignedXml(vInf.OwnerDocument)
         vAss.LoadXml(vSig)
         If vAss.SignedInfo.References.Count <> 1 Then Return "298|Rejeição: Assinatura difere do padrão do Sistema"
         Dim vRef As Reference = vAss.SignedInfo.References(0)
         If vRef.Uri <> "#" & vInf.GetAttribute("Id") Then Return "298|Rejeição: Assinatura difere do padrão do Sistema"
         Dim vCert As X509Certificate2 = Nothing
         For Each k In vAss.KeyInfo
            If TypeOf k Is KeyInfoX509Data AndAlso CType(k, KeyInfoX509Data).Certificates.Count > 0 Then vCert = CType(k, KeyInfoX509Data).Certificates(0)
         Next
         If vCert Is Nothing Then Return "290|Rejeição: Certificado Assinatura inválido"
         If Not vAss.CheckSignature(vCert, True) Then Return "297|Rejeição: Assinatura difere do calculado"
         vDigVal = Convert.ToBase64String(vRef.DigestValue)
         Return ""
      Catch ex As Exception
         Return "297|Rejeição: Assinatura difere do calculado"
      End Try
   End Function

   ' Check digit of the first 43 digits: weights 2 to 9 from the right, modulo 11.
   Function DigitoChave(vChave43 As String) As Integer
      Dim vSoma = 0, vPeso = 2
      For i = vChave43.Length - 1 To 0 Step -1
         vSoma += (AscW(vChave43(i)) - 48) * vPeso
         vPeso = If(vPeso = 9, 2, vPeso + 1)
      Next
      Dim vResto = vSoma Mod 11
      Return If(vResto < 2, 0, 11 - vResto)
   End Function

   Function ChaveValida(vChave As String) As Boolean
      Return RegularExpressions.Regex.IsMatch(vChave, "^\d{44}$") AndAlso DigitoChave(vChave.Substring(0, 43)) = AscW(vChave(43)) - 48
   End Function

   ' The key's parts against the note: cUF, AAMM of dhEmi, emitter CNPJ, model, series, number,
   ' emission type, code and check digit. "" or the rejection "cStat|xMotivo".
   Function Chave(vChave As String, vInf As XmlElement) As String
      If Not RegularExpressions.Regex.IsMatch(vChave, "^\d{44}$") Then Return "227|Rejeição: Erro na Chave de Acesso - Campo Id – falta a literal NFe"
      If Not ChaveValida(vChave) Then Return "253|Rejeição: Digito Verificador da chave de acesso composta inválida"
      Dim vEmi As String = Txt(vInf, "ide", "dhEmi")
      If vEmi = "" Then vEmi = Txt(vInf, "ide", "dEmi")
      Dim vMontada = Txt(vInf, "ide", "cUF") & If(vEmi.Length >= 7, vEmi.Substring(2, 2) & vEmi.Substring(5, 2), "") &
                     Txt(vInf, "emit", "CNPJ") & Txt(vInf, "ide", "mod") & Zeros(Txt(vInf, "ide", "serie"), 3) &
                     Zeros(Txt(vInf, "ide", "nNF"), 9) & Txt(vInf, "ide", "tpEmis") & Zeros(Txt(vInf, "ide", "cNF"), 8) & Txt(vInf, "ide", "cDV")
      If vMontada <> vChave Then Return "502|Rejeição: Erro na Chave de Acesso - Campo Id não corresponde à concatenação dos campos correspondentes"
      Return ""
   End Function

   Function Zeros(vNum As String, vTam As Integer) As String
      Return If(vNum.Length >= vTam, vNum, New String("0"c, vTam - vNum.Length) & vNum)
   End Function

   ' Text of the element reached by child names from vEl ("" when missing).
   Function Txt(vEl As XmlElement, ParamArray vCaminho() As String) As String
      Dim vAtual As XmlElement = vEl
      For Each vNome In vCaminho
         vAtual = Filho(vAtual, vNome)
         If vAtual Is Nothing Then Return ""
      Next
      Return vAtual.InnerText
   End Function

   Function Filho(vEl As XmlElement, vNome As String) As XmlElement
      If vEl Is Nothing Then Return Nothing
      For Each n As XmlNode In vEl.ChildNodes
         If n.NodeType = XmlNodeType.Element AndAlso n.LocalName = vNome Then Return n
      Next
      Return Nothing
   End Function

   Function Filhos(vEl As XmlElement, vNome As String) As List(Of XmlElement)
      Dim vLista As New List(Of XmlElement)
      For Each n As XmlNode In vEl.ChildNodes
         If n.NodeType = XmlNodeType.Element AndAlso n.LocalName = vNome Then vLista.Add(n)
      Next
      Return vLista
   End Function
End Module
