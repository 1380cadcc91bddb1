' Stand-in for the tax authority's (SEFAZ) web services: what it holds (authorised notes and their
' events, voided number ranges, receipts of batches, documents for DF-e distribution, counters),
' loaded from a JSON file at start and saved after each change. A file changed by someone else (a
' test putting its input, e.g. a note held as authorised) is read again before the next request.
Imports System.Text.Json

Public Class Nota
   Public Property Chave As String
   Public Property CNPJ As String
   Public Property Dest As String
   Public Property Modelo As String
   Public Property Serie As Integer
   Public Property Numero As Long
   Public Property Cancelada As Boolean
   Public Property nProt As String
   Public Property XmlNFe As String
   Public Property XmlProt As String
   Public Property Eventos As New List(Of Evento)
End Class

Public Class Evento
   Public Property Tipo As String
   Public Property Seq As Integer
   Public Property nProt As String
   Public Property XmlEvento As String
   Public Property XmlRet As String
End Class

Public Class Inutilizacao
   Public Property CNPJ As String
   Public Property Modelo As String
   Public Property Serie As Integer
   Public Property Ano As String
   Public Property Inicio As Long
   Public Property Fim As Long
   Public Property nProt As String
End Class

Public Class Recibo
   Public Property nRec As String
   Public Property cUF As String
   Public Property tpAmb As String
   Public Property dhRecbto As String
   Public Property Protocolos As New List(Of String)
End Class

' A document kept for DF-e distribution to the interested CNPJ, under its NSU.
Public Class DocDFe
   Public Property NSU As Long
   Public Property CNPJ As String
   Public Property Schema As String
   Public Property Xml As String
End Class

Public Class Estado
   Public Property UltProtocolo As Long
   Public Property UltRecibo As Long
   Public Property UltNSU As Long
   Public Property Notas As New List(Of Nota)
   Public Property Inutilizacoes As New List(Of Inutilizacao)
   Public Property Recibos As New List(Of Recibo)
   Public Property Documentos As New List(Of DocDFe)

   Public Shared Atual As New Estado
   Private Shared mArquivo As String
   Private Shared mLido As DateTime
   Private Shared ReadOnly mOpcoes As New JsonSerializerOptions With {.WriteIndented = True, .PropertyNameCaseInsensitive = True, .Encoder = Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping}

   Public Shared Sub Carrega(vArquivo As String)
      mArquivo = vArquivo
      If IO.File.Exists(vArquivo) Then
         Atual = JsonSerializer.Deserialize(Of Estado)(IO.File.ReadAllText(vArquivo), mOpcoes)
         mLido = IO.File.GetLastWriteTimeUtc(vArquivo)
      End If
   End Sub

   Public Shared Sub Atualiza()
      If IO.File.Exists(mArquivo) AndAlso IO.File.GetLastWriteTimeUtc(mArquivo) <> mLido Then Carrega(mArquivo)
   End Sub

   Public Shared Sub Grava()
      IO.File.WriteAllText(mArquivo & ".tmp", JsonSerializer.Serialize(Atual, mOpcoes))
      IO.File.Move(mArquivo & ".tmp", mArquivo, True)
      mLido = IO.File.GetLastWriteTimeUtc(mArquivo)
   End Sub

   ' Protocol numbers: 1 + cUF + year (2) + sequence (10), 15 digits.
   Public Function NovoProtocolo(vUF As String) As String
      UltProtocolo += 1
      Return "1" & Right("00" & vUF, 2) & DateTime.Now.ToString("yy") & UltProtocolo.ToString("0000000000")
   End Function

   ' Receipt numbers: cUF + 1 + sequence (12), 15 digits.
   Public Function NovoRecibo(vUF As String) As String
      UltRecibo += 1
      Return Right("00" & vUF, 2) & "1" & UltRecibo.ToString("000000000000")
   End Function

   Public Sub NovoDocumento(vCNPJ As String, vSchema As String, vXml As String)
      If vCNPJ = "" Then Return
      UltNSU += 1
      Documentos.Add(New DocDFe With {.NSU = UltNSU, .CNPJ = vCNPJ, .Schema = vSchema, .Xml = vXml})
   End Sub

   Public Function AchaNota(vChave As String) As Nota
      Return Notas.Find(Function(n) n.Chave = vChave)
   End Function

   Private Shared Function Right(s As String, n As Integer) As String
      Return s.Substring(s.Length - n)
   End Function
End Class
