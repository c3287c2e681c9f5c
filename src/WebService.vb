Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Net.Http.Formatting

''' <summary>
''' Wraps one archive server that may expose a REST API or an older SOAP service, choosing the
''' protocol once at construction and routing every later call through that choice.
''' </summary>
Public Class WebService

    ''' <summary>
    ''' Created once per instance with the server as base address; the REST branches share it and
    ''' store each new bearer token on its default headers.
    ''' </summary>
    Private httpClient As HttpClient
    ''' <summary>
    ''' Stays Nothing unless UseProxy is set; the same object serves the HTTP handler and every SOAP
    ''' service proxy set up in ConnectToServer.
    ''' </summary>
    Private webProxy As System.Net.WebProxy

    ''' <summary>
    ''' Builds the proxy and HTTP client first, because the connection probe at the end already
    ''' sends a request through them.
    ''' </summary>
    Public Sub New(setting As ArchiveSetting)
        ArchiveSetting = setting

        Dim handler As HttpClientHandler

        ' Without UseProxy the handler gets a Nothing proxy and webProxy stays unset.
        If ArchiveSetting.UseProxy Then
            webProxy = New System.Net.WebProxy()

            Dim builder As New UriBuilder
            builder.Host = ArchiveSetting.ProxyServer
            builder.Port = ArchiveSetting.ProxyPortNumber
            webProxy.Address = builder.Uri

            ' Any other identification method leaves Credentials unset, so the proxy is used
            ' without explicit credentials.
            Select Case ArchiveSetting.IdentificationMethod
                Case ProxyIdentificationMethods.Default
                    webProxy.Credentials = System.Net.CredentialCache.DefaultCredentials

                Case ProxyIdentificationMethods.Specific
                    webProxy.Credentials = New System.Net.NetworkCredential(ArchiveSetting.ProxyUsername, ArchiveSetting.ProxyPassword, ArchiveSetting.ProxyDomain)
            End Select
        End If

        handler = New HttpClientHandler() With {
            .Proxy = webProxy
        }

        httpClient = New HttpClient(handler) With {
            .BaseAddress = New Uri($"{If(ArchiveSetting.ServerSSL, "https", "http")}://{ArchiveSetting.ServerURL}")
        }

        ' Blocks the constructor until the probe finishes; an exception thrown by TestConnection
        ' reaches the caller wrapped in an AggregateException, and the instance is never created.
        UsingConnectionType = Task.Run(Function() TestConnection(ArchiveSetting.AccountID, ArchiveSetting.Username, ArchiveSetting.Password)).Result
    End Sub

    ''' <summary>
    ''' None means the probe found neither protocol accepting the credentials; the public methods
    ''' then return Nothing or 0 without sending requests.
    ''' </summary>
    Public Enum ConnectionType
        None = 0
        SOAP = 1
        REST = 2
    End Enum

    ''' <summary>
    ''' Serialized as the JSON body posted to the token endpoint by every REST branch and by the
    ''' probe.
    ''' </summary>
    Private Class TokenRequestModel
        Public Property AccountID As String
        Public Property Username As String
        Public Property Password As String

        Public Sub New(accountID As String, username As String, password As String)
            Me.AccountID = accountID
            Me.Username = username
            Me.Password = password
        End Sub
    End Class

    ''' <summary>
    ''' Read from a successful token response; only Token is used, so ExpiresIn has no effect here.
    ''' </summary>
    Private Class TokenModel
        Public Property Token As String
        Public Property ExpiresIn As Integer

        Public Sub New(token As String, expiresIn As Integer)
            Me.Token = token
            Me.ExpiresIn = expiresIn
        End Sub
    End Class

    ''' <summary>
    ''' JSON shape of the REST info response, copied into the SOAP FileInfo type so that both
    ''' protocols return the same type.
    ''' </summary>
    Private Class FileInfoModel
        Public Property LocationName As String

        Public Sub New(locationName As String)
            Me.LocationName = locationName
        End Sub
    End Class

    Public Property ArchiveSetting As ArchiveSetting
    ''' <summary>
    ''' Set only by the constructor; each public method branches on this value rather than probing
    ''' again.
    ''' </summary>
    Public Property UsingConnectionType As ConnectionType

    ''' <summary>
    ''' Points a SOAP proxy at /Data/Service.asmx on the same server and scheme as the REST base
    ''' address, with the timeout from application settings and the shared proxy when UseProxy is
    ''' set.
    ''' </summary>
    Private Sub ConnectToServer(ws As digiCentralArchiveSync.digiCentral.WebSite.Service)
        If ArchiveSetting.ServerSSL Then
            ws.Url = "https://" + ArchiveSetting.ServerURL + "/Data/Service.asmx"
        Else
            ws.Url = "http://" + ArchiveSetting.ServerURL + "/Data/Service.asmx"
        End If

        ws.Timeout = My.Settings.WebServiceTimeout

        If ArchiveSetting.UseProxy Then
            ws.Proxy = webProxy
        End If
    End Sub

    ''' <summary>
    ''' Returns the archive file after lastId for the account, or Nothing when the server reports
    ''' none or the connection type is None.
    ''' </summary>
    Public Async Function GetArchiveFileAsync(accountId As String, username As String, password As String, lastId As Integer) As Task(Of Byte())
        If UsingConnectionType = ConnectionType.REST Then
            ' A new token is requested on every call; nothing caches it between calls.
            Dim responseGetToken As HttpResponseMessage = Await httpClient.PostAsJsonAsync("/data/archive/token", New TokenRequestModel(accountId, username, password))
            If responseGetToken.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim tokenData = Await responseGetToken.Content.ReadAsAsync(Of TokenModel)()
                ' Stored on the shared client's default headers, so it stays on later requests
                ' until the next call replaces it.
                httpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", tokenData.Token)

                Dim response As HttpResponseMessage = Await httpClient.GetAsync($"/data/archive/{accountId}/{lastId}")
                If response.StatusCode = System.Net.HttpStatusCode.OK Then
                    Return Await response.Content.ReadAsAsync(Of Byte())
                ElseIf response.StatusCode = System.Net.HttpStatusCode.NotFound Then
                    ' NotFound maps to Nothing, matching the SOAP branch when the service returns
                    ' no data, so callers handle both cases the same way.
                    Return Nothing
                ElseIf response.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                    ' A 401 at this stage means the login worked but the account lacks archive
                    ' access, unlike a 401 from the token request.
                    Throw New ApplicationException(My.Resources.ArchiveSyncPermissionRequired)
                Else
                    ' The "d" format gives the numeric status, so a 503 with reason "Service
                    ' Unavailable" becomes "Error: 503 Service Unavailable".
                    Throw New ApplicationException($"Error: {response.StatusCode:d} {response.ReasonPhrase}")
                End If

            ElseIf responseGetToken.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                Throw New ApplicationException(My.Resources.LoginFailed)
            Else
                Throw New ApplicationException($"Error: {responseGetToken.StatusCode:d} {responseGetToken.ReasonPhrase}")
            End If

        ElseIf UsingConnectionType = ConnectionType.SOAP Then
            Dim ws As New digiCentralArchiveSync.digiCentral.WebSite.Service
            ConnectToServer(ws)
            ' The password is encoded as UTF-16, encrypted with the shared Cryptography parameters
            ' and sent as Base64; every SOAP branch repeats this sequence.
            Dim bytesPassword() As Byte = Cryptography.Encrypt(System.Text.Encoding.Unicode.GetBytes(password), Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
            Dim data() As Byte = ws.GetArchiveFile(accountId, username, Convert.ToBase64String(bytesPassword), lastId)
            If data Is Nothing Then
                Return Nothing
            Else
                ' File data comes back encrypted and is decrypted with the same parameters used
                ' for the password.
                Return Cryptography.Decrypt(data, Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
            End If

        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Follows the same token, request and status-code mapping as GetArchiveFileAsync, but against
    ''' the /info path.
    ''' </summary>
    Public Async Function GetArchiveFileInfo(accountId As String, username As String, password As String, lastId As Integer) As Task(Of digiCentral.WebSite.FileInfo)
        If UsingConnectionType = ConnectionType.REST Then
            Dim responseGetToken As HttpResponseMessage = Await httpClient.PostAsJsonAsync("/data/archive/token", New TokenRequestModel(accountId, username, password))
            If responseGetToken.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim tokenData = Await responseGetToken.Content.ReadAsAsync(Of TokenModel)()
                httpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", tokenData.Token)

                Dim response As HttpResponseMessage = Await httpClient.GetAsync($"/data/archive/{accountId}/{lastId}/info")
                If response.StatusCode = System.Net.HttpStatusCode.OK Then
                    Dim data = Await response.Content.ReadAsAsync(Of FileInfoModel)()
                    Return New digiCentral.WebSite.FileInfo With {.LocationName = data.LocationName}
                ElseIf response.StatusCode = System.Net.HttpStatusCode.NotFound Then
                    Return Nothing
                ElseIf response.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                    Throw New ApplicationException(My.Resources.ArchiveSyncPermissionRequired)
                Else
                    Throw New ApplicationException($"Error: {response.StatusCode:d} {response.ReasonPhrase}")
                End If
            ElseIf responseGetToken.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                Throw New ApplicationException(My.Resources.LoginFailed)
            Else
                Throw New ApplicationException($"Error: {responseGetToken.StatusCode:d} {responseGetToken.ReasonPhrase}")
            End If

        ElseIf UsingConnectionType = ConnectionType.SOAP Then
            Dim ws As New digiCentralArchiveSync.digiCentral.WebSite.Service
            ConnectToServer(ws)
            Dim bytesPassword() As Byte = Cryptography.Encrypt(System.Text.Encoding.Unicode.GetBytes(password), Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
            ' Unlike file data, the SOAP info result is returned as received, without decryption.
            Return ws.GetArchiveFileInfo(accountId, username, Convert.ToBase64String(bytesPassword), lastId)
        End If
        ' Reached only when the connection type is None.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the highest archive ID for the account; 0 covers NotFound over REST and a None
    ''' connection.
    ''' </summary>
    Public Async Function GetArchiveMaxID(accountId As String, username As String, password As String) As Task(Of Integer)
        If UsingConnectionType = ConnectionType.REST Then
            Dim responseGetToken As HttpResponseMessage = Await httpClient.PostAsJsonAsync("/data/archive/token", New TokenRequestModel(accountId, username, password))
            If responseGetToken.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim tokenData = Await responseGetToken.Content.ReadAsAsync(Of TokenModel)()
                httpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", tokenData.Token)

                Dim response As HttpResponseMessage = Await httpClient.GetAsync($"/data/archive/{accountId}/maxid")
                If response.StatusCode = System.Net.HttpStatusCode.OK Then
                    Return Await response.Content.ReadAsAsync(Of Integer)()
                ElseIf response.StatusCode = System.Net.HttpStatusCode.NotFound Then
                    Return 0
                ElseIf response.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                    Throw New ApplicationException(My.Resources.ArchiveSyncPermissionRequired)
                Else
                    Throw New ApplicationException($"Error: {response.StatusCode:d} {response.ReasonPhrase}")
                End If

            ElseIf responseGetToken.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
                Throw New ApplicationException(My.Resources.LoginFailed)
            Else
                Throw New ApplicationException($"Error: {responseGetToken.StatusCode:d} {responseGetToken.ReasonPhrase}")
            End If

        ElseIf UsingConnectionType = ConnectionType.SOAP Then
            Dim ws As New digiCentralArchiveSync.digiCentral.WebSite.Service
            ConnectToServer(ws)
            Dim bytesPassword() As Byte = Cryptography.Encrypt(System.Text.Encoding.Unicode.GetBytes(password), Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
            ' The SOAP call takes no lastId, since it asks for the maximum rather than one entry.
            Return ws.GetArchiveMaxID(accountId, username, Convert.ToBase64String(bytesPassword))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Decides the protocol from the token endpoint's status: 200 gives REST, 401 gives None, 404
    ''' falls back to a SOAP login test, and any other status throws.
    ''' </summary>
    Public Async Function TestConnection(accountId As String, username As String, password As String) As Task(Of ConnectionType)
        Dim responseGetToken As HttpResponseMessage = Await httpClient.PostAsJsonAsync("/data/archive/token", New TokenRequestModel(accountId, username, password))
        If responseGetToken.StatusCode = System.Net.HttpStatusCode.OK Then
            Return ConnectionType.REST
        ElseIf responseGetToken.StatusCode = System.Net.HttpStatusCode.Unauthorized Then
            Return ConnectionType.None
        ElseIf responseGetToken.StatusCode = System.Net.HttpStatusCode.NotFound Then
            Dim ws As New digiCentralArchiveSync.digiCentral.WebSite.Service
            ConnectToServer(ws)
            Dim bytesPassword() As Byte = Cryptography.Encrypt(System.Text.Encoding.Unicode.GetBytes(password), Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
            ' The SOAP TestConnection returns a Boolean: True selects SOAP and False selects None.
            Return If(ws.TestConnection(accountId, username, Convert.ToBase64String(bytesPassword)), ConnectionType.SOAP, ConnectionType.None)

        Else
            Throw New ApplicationException($"Error: {responseGetToken.StatusCode:d} {responseGetToken.ReasonPhrase}")
        End If

    End Function

End Class
