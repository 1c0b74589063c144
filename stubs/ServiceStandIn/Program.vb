' STAND-IN: starts the local stand-in for the vendor's Helpers and logging SOAP services.
' Usage: mono ServiceStandIn.exe [port] [lrs-off]   (port defaults to 8731)
Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8731)
        Dim lrsActive As Boolean = Not args.Contains("lrs-off")
        Dim server As New StandInServer(port, lrsActive)
        Console.WriteLine("Listening on http://*:" & port & "/ (LRS " & If(lrsActive, "on", "off") & ")")
        Console.WriteLine("Statements are written to " & server.StatementsFolder)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
