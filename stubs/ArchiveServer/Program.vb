' Command line of the stand-in archive web server and upgrade web service:
'   ArchiveServer.exe --account A --user U --password P --folder DIR [--https-port N] [--http-port N]
'                     [--no-rest] [--upgrade "Title" 2.5 http://address]
' Prints one line saying where it listens, then serves until the process is killed.
Module Program

    Function Main(args As String()) As Integer
        Dim account As String = Nothing, user As String = Nothing, password As String = Nothing, folder As String = Nothing
        Dim httpsPort = 443, httpPort = 80, rest = True
        Dim upgradeTitle As String = Nothing, upgradeVersion As Version = Nothing, upgradeAddress As String = Nothing
        Try
            Dim i = 0
            Dim nextArg = Function() As String
                              i += 1
                              If i >= args.Length Then Throw New ArgumentException($"{args(i - 1)} needs a value.")
                              Return args(i)
                          End Function
            While i < args.Length
                Select Case args(i)
                    Case "--account" : account = nextArg()
                    Case "--user" : user = nextArg()
                    Case "--password" : password = nextArg()
                    Case "--folder" : folder = nextArg()
                    Case "--https-port" : httpsPort = Integer.Parse(nextArg())
                    Case "--http-port" : httpPort = Integer.Parse(nextArg())
                    Case "--no-rest" : rest = False
                    Case "--upgrade"
                        upgradeTitle = nextArg()
                        upgradeVersion = Version.Parse(nextArg())
                        upgradeAddress = nextArg()
                    Case Else : Throw New ArgumentException($"Unknown argument {args(i)}.")
                End Select
                i += 1
            End While
            If account Is Nothing OrElse user Is Nothing OrElse password Is Nothing OrElse folder Is Nothing Then
                Throw New ArgumentException("--account, --user, --password and --folder are required.")
            End If
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException
            Console.Error.WriteLine(ex.Message)
            Console.Error.WriteLine("Usage: ArchiveServer.exe --account A --user U --password P --folder DIR [--https-port N] [--http-port N] [--no-rest] [--upgrade ""Title"" 2.5 http://address]")
            Return 2
        End Try

        Dim server As New StubServer(account, user, password, folder) With {
            .HttpsPort = httpsPort, .HttpPort = httpPort, .Rest = rest,
            .UpgradeTitle = upgradeTitle, .UpgradeVersion = upgradeVersion, .UpgradeAddress = upgradeAddress}
        Try
            server.Start()
        Catch ex As Exception
            Console.Error.WriteLine($"ArchiveServer cannot listen on ports {httpsPort} and {httpPort}: {ex.Message}")
            Return 1
        End Try
        Console.WriteLine($"ArchiveServer listening on https://localhost:{httpsPort}/ and http://localhost:{httpPort}/ (account {account}, folder {Path.GetFullPath(folder)}, REST {If(rest, "on", "off")})")
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

End Module
