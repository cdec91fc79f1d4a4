' Stand-in host for the servers DORVADEX talks to and that can't be had here: the SQL Server
' stand-in (TDS on 127.0.0.1:1433, over MariaDB), the VIES checkVatService and the exchange
' intermediary. Started by run.sh; runs until it is stopped.
Module Program
    Sub Main(args As String())
        Dim dataDir As String = If(args.Length > 0, args(0), ".run")
        TdsServer.Start(dataDir)
        ViesService.Start(dataDir)
        ExchangeService.Start(dataDir)
        Console.WriteLine("Services ready")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
