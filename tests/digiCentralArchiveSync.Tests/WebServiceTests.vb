Imports digiCentralArchiveSync

''' <summary>The connection test and the REST-then-SOAP choice that every web call rests on.</summary>
<TestFixture>
Public Class WebServiceTests

    <Test>
    Public Sub TheConnectionIsRestWhereTheServerHasItSoapWhereNotAndNoneForAWrongPassword()
        Dim restServer = StartServer(NewFolder())
        ' The second stub has no REST, so the same login can only succeed over SOAP.
        Dim soapServer = StartServer(NewFolder(), rest:=False)
        Try
            Dim rest = NewAccount(restServer, NewFolder())
            Dim soap = NewAccount(soapServer, NewFolder())
            ' The constructor settles the connection type, trying REST before falling back to
            ' SOAP.
            Assert.That(New WebService(rest).UsingConnectionType, [Is].EqualTo(WebService.ConnectionType.REST))
            Assert.That(New WebService(soap).UsingConnectionType, [Is].EqualTo(WebService.ConnectionType.SOAP))
            Dim plain = NewAccount(soapServer, NewFolder())
            plain.ServerSSL = False
            ' With ServerSSL off, the account is pointed at the plain HTTP port.
            plain.ServerURL = "localhost:" & soapServer.HttpPort
            Assert.That(New WebService(plain).UsingConnectionType, [Is].EqualTo(WebService.ConnectionType.SOAP), "without SSL, over http")

            ' A wrong password gives None on both servers, so the choice depends on logging in,
            ' not only on reaching the server.
            rest.Password = "wrong"
            soap.Password = "wrong"
            Assert.That(New WebService(rest).UsingConnectionType, [Is].EqualTo(WebService.ConnectionType.None))
            Assert.That(New WebService(soap).UsingConnectionType, [Is].EqualTo(WebService.ConnectionType.None))
        Finally
            restServer.Stop()
            soapServer.Stop()
        End Try
    End Sub

    <Test>
    Public Sub TheHighestIDAndTheEndOfTheArchiveComeTheSameOverSoapAsOverRest()
        Dim folder = NewFolder()
        WriteFile(folder, "a.ddd", Card(1, "DRV0000000001000"))
        ' The subfolder name is expected back as the LocationName of ID 1.
        WriteFile(folder, "Depot/b.ddd", Card(2, "WSC0000000002000"))
        ' The same three answers are required over REST and over SOAP.
        For Each rest In {True, False}
            Dim server = StartServer(folder, rest)
            Try
                Dim setting = NewAccount(server, NewFolder())
                Dim service As New WebService(setting)
                Assert.That(service.GetArchiveMaxID(Account, User, Password).Result, [Is].EqualTo(2))
                ' Asking for the file after the highest ID returns Nothing, which marks the end of
                ' the archive.
                Assert.That(service.GetArchiveFileAsync(Account, User, Password, 2).Result, [Is].Null, "nothing after the last file")
                Assert.That(service.GetArchiveFileInfo(Account, User, Password, 1).Result.LocationName, [Is].EqualTo("Depot"))
            Finally
                server.Stop()
            End Try
        Next
    End Sub

End Class
