''' <summary>
''' Stand-in for the SNS web server of the "PNE2" kind that drasaRel reads. It is not that server:
''' it serves, from a data file, only the pages and pictures the program requests, in the markup
''' the program's own checks and patterns read, and the page the data file holds for each other host
''' it names, to requests that come through it as a proxy (http_proxy). Usage: SnsStandIn.exe PORT
''' DATAFILE
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Dim dataPath As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.xml"))
        Dim server As New SnsServer(port, dataPath)
        server.Start()
        Console.WriteLine("SNS stand-in (PNE2 kind) for drasaRel, data: " & dataPath)
        Console.WriteLine("SNS URL: http://127.0.0.1:" & port & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
