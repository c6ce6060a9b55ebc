' Stands in for Microsoft SQL Server: the listener. Usage: mono SqlServerStandIn.exe PORT [DATADIR]
' It listens on 127.0.0.1:PORT only; DATADIR (default ./data) holds the databases as SQLite files.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Public Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: SqlServerStandIn PORT [DATADIR]")
            Environment.Exit(2)
        End If
        Dim dataDir As String = If(args.Length > 1, args(1), IO.Path.Combine(Environment.CurrentDirectory, "data"))
        Dim cat As New Catalog(IO.Path.GetFullPath(dataDir))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & CType(listener.LocalEndpoint, IPEndPoint).Port & " data " & cat.DataDir)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim s As New TdsSession(client, cat)
            Dim t As New Thread(AddressOf s.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module
