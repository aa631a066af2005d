' Starts the update-server stand-in: UpdateServer.exe [port] [versions file]
' (by default port 8731 and the versions.xml beside the program).
Module Program

    Sub Main(ByVal args As String())
        Dim strPort As String = If(args.Length > 0, args(0), "8731")
        Dim strFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "versions.xml"))
        Dim objServer As New VersionServer("http://127.0.0.1:" & strPort & "/", strFile)
        objServer.Start()
        Console.WriteLine("Update server on http://127.0.0.1:" & strPort & "/VersionInfo.asmx serving " & strFile & ".")
        ' Run from a terminal it stops on Enter; started in the background it runs until it is ended.
        If Console.IsInputRedirected Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Console.WriteLine("Press Enter to stop.")
        Console.ReadLine()
        objServer.Stop()
    End Sub

End Module
