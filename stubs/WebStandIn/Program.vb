' Web stand-in: runs the proxy from the command line, WebStandIn.exe PORT [DATADIR], until the process is ended.
Module Program

    Sub Main(args As String())
        Dim server As New ProxyServer(CInt(args(0)), If(args.Length > 1, args(1), Nothing))
        server.Start()
        Console.WriteLine("WebStandIn proxy on 127.0.0.1:" & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
