' Stand-in for the tax authority's (SEFAZ) NF-e/NFC-e 4.00 web services for this project: command line and start-up.
' dotnet Sefaz.dll --port <n> --data <folder> [--log <file>]
' Plain http on 127.0.0.1:<port>; any path answers (the service is told by the message it carries).
' Its state (notes, events, voided ranges, receipts, counters) is kept in <folder>/sefaz.json.
Module Program
   Function Main(args As String()) As Integer
      Dim vPorta As Integer = 14350
      Dim vPasta As String = "data"
      For i = 0 To args.Length - 2
         Select Case args(i).ToLowerInvariant()
            Case "--port" : vPorta = CInt(args(i + 1))
            Case "--data" : vPasta = args(i + 1)
            Case "--log" : Servidor.LogPath = IO.Path.GetFullPath(args(i + 1))
         End Select
      Next
      vPasta = IO.Path.GetFullPath(vPasta)
      IO.Directory.CreateDirectory(vPasta)
      Estado.Carrega(IO.Path.Combine(vPasta, "sefaz.json"))
      Servidor.Escuta(vPorta)
      Return 0
   End Function
End Module
