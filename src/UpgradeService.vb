' Asks the upgrade web service whether a newer application version exists and fetches it. Each
' call builds a fresh service client and applies the configured timeout before making its single
' request. When the first archive setting asks for a proxy, that proxy is applied too.
Imports System.Net
Imports digiCentralArchiveSync.digiCentral.UpgradeService

Public Class UpgradeService
    Public Function IsApplicationUpgradeAvailable(ByVal title As String, ByVal major As Byte, ByVal minor As Byte) As Boolean
        Dim Service As New digiCentralArchiveSync.digiCentral.UpgradeService.Service()
        ConnectToServer(Service)
        Return Service.IsApplicationUpgradeAvailable(title, major, minor)
    End Function

    Public Function GetApplicationUpgrade(ByVal title As String, ByVal major As Byte, ByVal minor As Byte, ByRef newMajor As Byte, ByRef newMinor As Byte) As String
        Dim Service As New digiCentralArchiveSync.digiCentral.UpgradeService.Service()
        ConnectToServer(Service)
        ' newMajor and newMinor are passed by reference, so whatever the service call writes to
        ' them reaches the caller.
        Return Service.GetApplicationUpgrade(title, major, minor, newMajor, newMinor)
    End Function

    Private Sub ConnectToServer(ByVal ws As Service)
        ws.Timeout = My.Settings.WebServiceTimeout

        ' Only the first archive setting's proxy choice is used; with no settings, no proxy is set
        ' here.
        Dim ArchiveSetting As ArchiveSetting = If(My.ApplicationSettings.ArchiveSettings.Count > 0, My.ApplicationSettings.ArchiveSettings.Item(0), Nothing)
        If ArchiveSetting IsNot Nothing AndAlso ArchiveSetting.UseProxy Then
            Dim Proxy As New WebProxy()
            Dim Builder As New UriBuilder()
            Builder.Host = ArchiveSetting.ProxyServer
            Builder.Port = ArchiveSetting.ProxyPortNumber
            Proxy.Address = Builder.Uri
            ' Any other identification method leaves the proxy without credentials.
            Select Case ArchiveSetting.IdentificationMethod
                Case ProxyIdentificationMethods.Default
                    Proxy.Credentials = CredentialCache.DefaultCredentials
                Case ProxyIdentificationMethods.Specific
                    Proxy.Credentials = New NetworkCredential(ArchiveSetting.ProxyUsername, ArchiveSetting.ProxyPassword, ArchiveSetting.ProxyDomain)
            End Select
            ws.Proxy = Proxy
        End If

    End Sub

End Class
