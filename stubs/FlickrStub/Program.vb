' Stand-in for the Flickr service: starts Server on a port and data file given on the command line
' (defaults: 8089 and the data.xml beside this program) and serves until it is killed.
Module Program

    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8089)
        Dim dataFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"))
        Dim stub As New Server(dataFile, port)
        stub.Start()
        Console.WriteLine("Stand-in Flickr service listening on port " & port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
