' Stand-in for SQL Server for this project: command line and start-up.
' dotnet SqlServer.dll --port <n> --data <folder> --script <create-database.sql> [--sa-password <pw>] [--log <file>] [--no-create <db>[,<db>]]
'   [--script-db <db>=<file>] (the script that makes that one database, e.g. CEP=stubs/Cep/CriaCep.sql)
Module Program
   Function Main(args As String()) As Integer
      Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
      Conv.Enc1252 = Encoding.GetEncoding(1252)
      Dim srv As New Server With {.Port = 1433, .DataDir = "data", .SaPassword = "SqlStandIn#1"}
      For i = 0 To args.Length - 2
         Select Case args(i).ToLowerInvariant()
            Case "--port" : srv.Port = CInt(args(i + 1))
            Case "--data" : srv.DataDir = args(i + 1)
            Case "--script" : srv.ScriptPath = IO.Path.GetFullPath(args(i + 1))
            Case "--sa-password" : srv.SaPassword = args(i + 1)
            Case "--log" : srv.LogPath = IO.Path.GetFullPath(args(i + 1))
            Case "--no-create" : srv.NoCreate.UnionWith(args(i + 1).Split(","c))
            Case "--script-db" : srv.DbScripts(args(i + 1).Split("="c)(0)) = IO.Path.GetFullPath(args(i + 1).Substring(args(i + 1).IndexOf("="c) + 1))
         End Select
      Next
      srv.DataDir = IO.Path.GetFullPath(srv.DataDir)
      IO.Directory.CreateDirectory(srv.DataDir)
      SQLitePCL.Batteries_V2.Init()
      srv.Listen()
      Return 0
   End Function
End Module
