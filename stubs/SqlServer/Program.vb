''' <summary>
''' Stands in for SQL Server: dotnet run --project stubs/SqlServer -- &lt;port&gt; &lt;database file&gt;
''' </summary>
Module Program

    Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer <port> <database file>")
            Environment.Exit(2)
        End If
        Dim server As New TdsServer(CInt(args(0)), args(1))
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1,{0}", server.Port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
