''' <summary>
''' Starts the SQL Server stand-in on 127.0.0.1 at the port given as the first argument, and serves
''' until the process is stopped.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim server As New TdsServer(CInt(args(0)))
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & server.Port)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
