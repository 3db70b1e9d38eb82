' Part of a stand-in for Microsoft SQL Server: the program. Listens on 127.0.0.1:<port> and serves each
' client connection on a thread of its own; databases live as SQLite files in <dataFolder>.
Imports System.Net
Imports System.Net.Sockets

Module Program
    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer <port> <dataFolder>")
            Return 2
        End If
        Text.Encoding.RegisterProvider(Text.CodePagesEncodingProvider.Instance)
        Dim folder = IO.Path.GetFullPath(args(1))
        IO.Directory.CreateDirectory(folder)
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine($"listening on 127.0.0.1:{args(0)}")
        Console.Out.Flush()
        While True
            Dim client = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Call New TdsConnection(client, folder).Serve()) With {.IsBackground = True}
            t.Start()
        End While
        Return 0
    End Function
End Module
