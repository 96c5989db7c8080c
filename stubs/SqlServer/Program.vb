' Starts the SQL Server stand-in on 127.0.0.1:1433 with the script named on the command line.
Module Program
    Sub Main(args As String())
        Dim server As New Server(1433, args(0))
        server.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:1433")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
