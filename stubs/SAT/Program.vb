' Stand-in for the SAT fiscal device (CF-e SAT, model 59) and the program that drives it: it watches
' <dir>\REQ for the SATnnnnnn.REQ files that NorreRen's gFunTransmiteSAT drops (lines: EnviarDadosVenda,
' session, path of the sale's CF-e XML) and answers each in <dir>\RESP\SATnnnnnn.RES with the
' EnviarDadosVenda fields: session|06000|0000|message|||CF-e (base64, signed by the device)|timeStamp|CFe<key>|total|CPF/CNPJ|QR signature,
' or session|06010|1999|reason for a sale it can't take. The key, numbers, totals and the signature are
' computed from the request; the coupon counter is kept in <dir>\sat-estado.txt.
' dotnet SAT.dll --dir <folder> [--serie <9 digits>] [--uf <IBGE code>]
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml

Module Program
   Private mDir As String, mSerie As String = "900000001", mUF As String = "35"
   Private mChave As RSA = RSA.Create(2048)
   ' The device's own certificate (a real SAT gets one at its activation): it signs each CF-e.
   Private mCert As X509Certificate2 = New CertificateRequest("CN=SAT CF-e", mChave, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1).CreateSelfSigned(Now.AddDays(-1), Now.AddYears(5))
   Private mInv As CultureInfo = CultureInfo.InvariantCulture

   Function Main(args As String()) As Integer
      For i = 0 To args.Length - 2
         Select Case args(i)
            Case "--dir" : mDir = IO.Path.GetFullPath(args(i + 1))
            Case "--serie" : mSerie = args(i + 1)
            Case "--uf" : mUF = args(i + 1)
         End Select
      Next
      IO.Directory.CreateDirectory(IO.Path.Combine(mDir, "REQ"))
      IO.Directory.CreateDirectory(IO.Path.Combine(mDir, "RESP"))
      Do
         For Each lcReq In IO.Directory.GetFiles(IO.Path.Combine(mDir, "REQ"), "*.REQ")
            Try
               Dim lcLinhas() As String = IO.File.ReadAllLines(lcReq)
               Dim lcRes As String = IO.Path.Combine(mDir, "RESP", IO.Path.GetFileNameWithoutExtension(lcReq) & ".RES")
               IO.File.WriteAllText(lcRes & ".tmp", mFunResponde(lcLinhas))
               IO.File.Move(lcRes & ".tmp", lcRes, True)
               IO.File.Delete(lcReq)
            Catch ex As IO.IOException
               ' still being written: next round
            End Try
         Next
         Threading.Thread.Sleep(100)
      Loop
   End Function

   Private Function mFunResponde(lcLinhas() As String) As String
      If lcLinhas.Length < 3 OrElse lcLinhas(0).Trim() <> "EnviarDadosVenda" Then
         Return If(lcLinhas.Length > 1, lcLinhas(1).Trim(), "") & "|06099|1999|Comando desconhecido|||"
      End If
      Dim lcSessao As String = lcLinhas(1).Trim()
      Dim lcXml As New XmlDocument()
      Try
         lcXml.Load(lcLinhas(2).Trim().Replace("\", "/"))
      Catch ex As Exception
         Return lcSessao & "|06010|1999|Arquivo de venda ilegivel: " & ex.Message.Replace("|", " ") & "|||"
      End Try
      Dim lcInf As XmlElement = lcXml.SelectSingleNode("/CFe/infCFe")
      Dim lcEmit As String = If(lcXml.SelectSingleNode("/CFe/infCFe/emit/CNPJ")?.InnerText, "")
      If lcInf Is Nothing OrElse lcInf.SelectSingleNode("ide/signAC") Is Nothing OrElse lcInf.SelectSingleNode("ide/numeroCaixa") Is Nothing Then Return lcSessao & "|06010|1999|Grupo ide incompleto|||"
      If Not Text.RegularExpressions.Regex.IsMatch(lcEmit, "^\d{14}$") Then Return lcSessao & "|06010|1999|CNPJ do emitente invalido|||"
      Dim lcItens As XmlNodeList = lcInf.SelectNodes("det")
      If lcItens.Count = 0 Then Return lcSessao & "|06010|1999|CF-e sem itens|||"

      ' Items and totals, as the device computes them.
      Dim lnProd As Decimal = 0
      For Each lcDet As XmlElement In lcItens
         Dim lcProd As XmlElement = lcDet("prod")
         Dim lnItem As Decimal = Math.Round(mFunDec(lcProd("qCom")) * mFunDec(lcProd("vUnCom")), 2)
         mSubAcrescenta(lcProd, "vProd", mFunValor(lnItem), "indRegra")
         mSubAcrescenta(lcProd, "vItem", mFunValor(lnItem), Nothing)
         lnProd += lnItem
      Next
      Dim lnPago As Decimal = 0
      For Each lcMP As XmlElement In lcInf.SelectNodes("pgto/MP")
         lnPago += mFunDec(lcMP("vMP"))
      Next
      If lnPago < lnProd Then Return lcSessao & "|06010|1999|Valor dos pagamentos menor que o total do CF-e|||"
      Dim lcTotal As XmlElement = lcInf("total")
      If lcTotal Is Nothing Then lcTotal = lcInf.InsertBefore(lcXml.CreateElement("total"), lcInf("pgto"))
      lcTotal.RemoveAll()
      Dim lcIcmsTot As XmlElement = lcTotal.AppendChild(lcXml.CreateElement("ICMSTot"))
      mSubAcrescenta(lcIcmsTot, "vProd", mFunValor(lnProd), Nothing)
      mSubAcrescenta(lcTotal, "vCFe", mFunValor(lnProd), Nothing)
      mSubAcrescenta(lcInf("pgto"), "vTroco", mFunValor(lnPago - lnProd), Nothing)

      ' The key: UF, year/month, issuer CNPJ, model 59, device serial, coupon number, random code, check digit.
      Dim lnNumero As Integer = 1
      Dim lcEstado As String = IO.Path.Combine(mDir, "sat-estado.txt")
      If IO.File.Exists(lcEstado) Then lnNumero = CInt(IO.File.ReadAllText(lcEstado).Trim()) + 1
      IO.File.WriteAllText(lcEstado, lnNumero.ToString())
      Dim lcAgora As Date = Now
      Dim lcCodigo As String = Random.Shared.Next(0, 1000000).ToString("000000")
      Dim lcChave As String = mUF & lcAgora.ToString("yyMM") & lcEmit & "59" & mSerie & lnNumero.ToString("000000") & lcCodigo
      lcChave &= mFunDV(lcChave)
      Dim lcDest As String = If(lcInf.SelectSingleNode("dest/CNPJ|dest/CPF")?.InnerText, "")
      Dim lcTimeStamp As String = lcAgora.ToString("yyyyMMddHHmmss")
      ' QR-code signature: the device's RSA-SHA256 over key|timestamp|total|buyer, as its QR code carries them.
      Dim lcAssQR As String = Convert.ToBase64String(mChave.SignData(Text.Encoding.UTF8.GetBytes(lcChave & "|" & lcTimeStamp & "|" & mFunValor(lnProd) & "|" & lcDest), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))

      lcInf.SetAttribute("Id", "CFe" & lcChave)
      lcInf.SetAttribute("versao", "0.07")
      Dim lcIde As XmlElement = lcInf("ide")
      Dim lcPrimeiro As XmlNode = lcIde.FirstChild
      For Each lcPar In {({"cUF", mUF}), ({"cNF", lcCodigo}), ({"mod", "59"}), ({"nserieSAT", mSerie}), ({"nCFe", lnNumero.ToString("000000")}),
                         ({"dEmi", lcAgora.ToString("yyyyMMdd")}), ({"hEmi", lcAgora.ToString("HHmmss")}), ({"cDV", Right(lcChave, 1)}), ({"tpAmb", "2"})}
         Dim lcEl As XmlElement = lcXml.CreateElement(lcPar(0))
         lcEl.InnerText = lcPar(1)
         lcIde.InsertBefore(lcEl, lcPrimeiro)
      Next
      mSubAcrescenta(lcIde, "assinaturaQRCODE", lcAssQR, "numeroCaixa")
      ' The CF-e signed by the device (XML-DSig of infCFe, RSA-SHA256, its certificate in KeyInfo).
      Dim lcAss As New SignedXml(lcXml) With {.SigningKey = mChave}
      Dim lcRef As New Reference("#" & lcInf.GetAttribute("Id")) With {.DigestMethod = SignedXml.XmlDsigSHA256Url}
      lcRef.AddTransform(New XmlDsigEnvelopedSignatureTransform())
      lcRef.AddTransform(New XmlDsigC14NTransform())
      lcAss.AddReference(lcRef)
      lcAss.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA256Url
      lcAss.KeyInfo.AddClause(New KeyInfoX509Data(mCert))
      lcAss.ComputeSignature()
      lcXml.DocumentElement.AppendChild(lcXml.ImportNode(lcAss.GetXml(), True))
      Dim lcCFe As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(lcXml.OuterXml))
      Return String.Join("|", {lcSessao, "06000", "0000", "Emitido com sucesso + conteudo notas.", "", "", lcCFe, lcTimeStamp, "CFe" & lcChave, mFunValor(lnProd), lcDest, lcAssQR})
   End Function

   ' Adds <vNome>vValor</vNome> to vPai, before its vAntes child when given.
   Private Sub mSubAcrescenta(vPai As XmlElement, vNome As String, vValor As String, vAntes As String)
      Dim lcEl As XmlElement = vPai.OwnerDocument.CreateElement(vNome)
      lcEl.InnerText = vValor
      If vAntes IsNot Nothing AndAlso vPai(vAntes) IsNot Nothing Then vPai.InsertBefore(lcEl, vPai(vAntes)) Else vPai.AppendChild(lcEl)
   End Sub

   Private Function mFunDec(vEl As XmlElement) As Decimal
      If vEl Is Nothing Then Return 0
      Return Decimal.Parse(vEl.InnerText.Trim(), mInv)
   End Function

   Private Function mFunValor(vValor As Decimal) As String
      Return vValor.ToString("0.00", mInv)
   End Function

   ' Modulus-11 check digit of the key (weights 2..9 from the right; 0 for remainders 0 and 1).
   Private Function mFunDV(vChave As String) As String
      Dim lnSoma As Integer = 0, lnPeso As Integer = 2
      For i = vChave.Length - 1 To 0 Step -1
         lnSoma += (AscW(vChave(i)) - 48) * lnPeso
         lnPeso = If(lnPeso = 9, 2, lnPeso + 1)
      Next
      Dim lnResto As Integer = lnSoma Mod 11
      Return If(lnResto < 2, "0", (11 - lnResto).ToString())
   End Function
End Module
