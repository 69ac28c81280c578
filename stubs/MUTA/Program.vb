' Stand-in for the regional MUTA web service: starts MutaServer on 127.0.0.1.
' Usage: mono MUTA.exe [--port 8085] [--key aua-demo] [--secret aua-segreto]
Module Program

    Sub Main(args As String())
        Dim port As Integer = 8085
        Dim key As String = "aua-demo"
        Dim secret As String = "aua-segreto"
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : port = Integer.Parse(args(i + 1))
                Case "--key" : key = args(i + 1)
                Case "--secret" : secret = args(i + 1)
            End Select
        Next
        Dim server As New MutaServer(port, key, secret)
        server.Start()
        Console.WriteLine("MUTA in ascolto su " & server.BaseAddress)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
