' SQL Server stand-in: the exe, started as SqlServerStandIn.exe PORT DATADIR.
Module Program
    Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServerStandIn.exe PORT DATADIR")
            Environment.Exit(2)
        End If
        Dim lServer As New TdsServer(CInt(args(0)), args(1))
        ' Loopback only; SQL Server listens on every address.
        lServer.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & args(0) & ", databases in " & Path.GetFullPath(args(1)))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
