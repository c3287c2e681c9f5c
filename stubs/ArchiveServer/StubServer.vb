' Stand-in for the archive web server and the upgrade web service: serves one account's archive
' folder over REST (/data/archive/...) and SOAP (/Data/Service.asmx), and offers one application
' upgrade (/Upgrades/Service.asmx), on an HttpListener bound to an https and an http port.
Imports System.Net
Imports System.Web.Script.Serialization
Imports System.Xml
Imports System.Xml.Linq

Public Class StubServer

    Private Shared ReadOnly SoapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly ServiceNs As XNamespace = "digiCentral.Website"
    Private Shared ReadOnly CertificateLock As New Object()

    Private ReadOnly accountID As String
    Private ReadOnly username As String
    Private ReadOnly password As String
    Private ReadOnly archiveFolder As String
    Private ReadOnly tokens As New System.Collections.Concurrent.ConcurrentDictionary(Of String, String)
    Private listener As HttpListener

    Public Sub New(accountID As String, username As String, password As String, archiveFolder As String)
        Me.accountID = accountID
        Me.username = username
        Me.password = password
        Me.archiveFolder = Path.GetFullPath(archiveFolder)
    End Sub

    Public Property HttpsPort As Integer = 443
    Public Property HttpPort As Integer = 80
    ''' <summary>When False, every /data/... path answers 404, so clients fall back to SOAP.</summary>
    Public Property Rest As Boolean = True
    Public Property UpgradeTitle As String
    ''' <summary>The offered version (major.minor); Nothing offers no upgrade.</summary>
    Public Property UpgradeVersion As Version
    Public Property UpgradeAddress As String

    Public Sub Start()
        If listener IsNot Nothing Then Throw New InvalidOperationException("The server is already running.")
        EnsureCertificate(HttpsPort)
        Dim l As New HttpListener()
        l.Prefixes.Add($"https://localhost:{HttpsPort}/")
        l.Prefixes.Add($"http://localhost:{HttpPort}/")
        Try
            l.Start()
        Catch
            l.Close()
            Throw
        End Try
        listener = l
        Dim listenThread As New Thread(Sub() Listen(l)) With {.IsBackground = True, .Name = "ArchiveServer"}
        listenThread.Start()
    End Sub

    Public Sub [Stop]()
        If listener Is Nothing Then Return
        listener.Close()
        listener = Nothing
    End Sub

    Private Sub Listen(l As HttpListener)
        Do
            Dim context As HttpListenerContext
            Try
                context = l.GetContext()
            Catch
                Return
            End Try
            ThreadPool.QueueUserWorkItem(AddressOf Answer, context)
        Loop
    End Sub

    Private Sub Answer(state As Object)
        Dim context = DirectCast(state, HttpListenerContext)
        Try
            Dim body As Byte()
            Using buffer As New MemoryStream()
                context.Request.InputStream.CopyTo(buffer)
                body = buffer.ToArray()
            End Using
            Dim requestPath As String = context.Request.Url.AbsolutePath
            If requestPath.Equals("/Data/Service.asmx", StringComparison.OrdinalIgnoreCase) Then
                AnswerSoap(context.Response, body, AddressOf ArchiveOperation)
            ElseIf requestPath.Equals("/Upgrades/Service.asmx", StringComparison.OrdinalIgnoreCase) Then
                AnswerSoap(context.Response, body, AddressOf UpgradeOperation)
            ElseIf Rest AndAlso requestPath.StartsWith("/data/", StringComparison.OrdinalIgnoreCase) Then
                AnswerRest(context, requestPath, body)
            Else
                Send(context.Response, 404, Nothing, Nothing)
            End If
        Catch ex As Exception
            Try
                Send(context.Response, 500, "text/plain; charset=utf-8", Encoding.UTF8.GetBytes(ex.Message))
            Catch
            End Try
        End Try
    End Sub

    Private Shared Sub Send(response As HttpListenerResponse, status As Integer, contentType As String, body As Byte())
        If body Is Nothing Then body = New Byte() {}
        response.StatusCode = status
        If contentType IsNot Nothing Then response.ContentType = contentType
        response.ContentLength64 = body.Length
        response.OutputStream.Write(body, 0, body.Length)
        response.Close()
    End Sub

    ' ---- The archive ----

    Private Class ArchiveEntry
        Public ID As Integer
        Public FullPath As String
        Public LocationName As String
    End Class

    ''' <summary>Every file under the folder, ordered by relative path, numbered from 1.</summary>
    Private Function Scan() As List(Of ArchiveEntry)
        Dim entries As New List(Of ArchiveEntry)
        If Not Directory.Exists(archiveFolder) Then Return entries
        Dim separators = {Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar}
        Dim relativePaths = Directory.GetFiles(archiveFolder, "*", SearchOption.AllDirectories).
            Select(Function(f) f.Substring(archiveFolder.Length).TrimStart(separators)).
            OrderBy(Function(f) f, StringComparer.Ordinal)
        For Each relativePath In relativePaths
            Dim location = Path.GetDirectoryName(relativePath)
            entries.Add(New ArchiveEntry With {
                .ID = entries.Count + 1,
                .FullPath = Path.Combine(archiveFolder, relativePath),
                .LocationName = If(String.IsNullOrEmpty(location), Nothing, location)})
        Next
        Return entries
    End Function

    Private Function NextFile(lastID As Integer) As ArchiveEntry
        Return Scan().FirstOrDefault(Function(e) e.ID > lastID)
    End Function

    Private Function FileWithID(id As Integer) As ArchiveEntry
        Return Scan().FirstOrDefault(Function(e) e.ID = id)
    End Function

    ''' <summary>ID (4 bytes big-endian) + last-write time (4 bytes big-endian, seconds since 1970 UTC) + content.</summary>
    Private Shared Function Payload(entry As ArchiveEntry) As Byte()
        Dim content = File.ReadAllBytes(entry.FullPath)
        Dim seconds = CUInt(Math.Floor((File.GetLastWriteTimeUtc(entry.FullPath) - New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds))
        Dim result(content.Length + 7) As Byte
        WriteBigEndian(result, 0, CUInt(entry.ID))
        WriteBigEndian(result, 4, seconds)
        Array.Copy(content, 0, result, 8, content.Length)
        Return result
    End Function

    Private Shared Sub WriteBigEndian(buffer As Byte(), offset As Integer, value As UInteger)
        For i = 0 To 3
            buffer(offset + i) = CByte((value >> (24 - 8 * i)) And &HFFUI)
        Next
    End Sub

    ' ---- REST ----

    Private Sub AnswerRest(context As HttpListenerContext, requestPath As String, body As Byte())
        Dim parts = requestPath.Trim("/"c).Split("/"c).Select(Function(p) Uri.UnescapeDataString(p)).ToArray()
        If parts.Length < 3 OrElse Not parts(1).Equals("archive", StringComparison.OrdinalIgnoreCase) Then
            Send(context.Response, 404, Nothing, Nothing)
            Return
        End If

        If parts.Length = 3 AndAlso parts(2).Equals("token", StringComparison.OrdinalIgnoreCase) Then
            Dim request As Dictionary(Of String, Object)
            Try
                request = New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(Encoding.UTF8.GetString(body).TrimStart(ChrW(&HFEFF)))
            Catch
                request = Nothing
            End Try
            If request Is Nothing Then
                Send(context.Response, 400, Nothing, Nothing)
                Return
            End If
            Dim fields As New Dictionary(Of String, Object)(request, StringComparer.OrdinalIgnoreCase)
            Dim field = Function(name As String) If(fields.ContainsKey(name), TryCast(fields(name), String), Nothing)
            If field("AccountID") = accountID AndAlso field("Username") = username AndAlso field("Password") = password Then
                Dim token = Guid.NewGuid().ToString("N")
                tokens(token) = accountID
                SendJson(context.Response, New Dictionary(Of String, Object) From {{"Token", token}, {"ExpiresIn", 3600}})
            Else
                Send(context.Response, 401, Nothing, Nothing)
            End If
            Return
        End If

        ' /data/archive/{account}/...: only with a token this server issued for that account.
        Dim account = parts(2)
        Dim authorization = If(context.Request.Headers("Authorization"), "")
        Dim tokenAccount As String = Nothing
        If Not authorization.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) OrElse
           Not tokens.TryGetValue(authorization.Substring(7).Trim(), tokenAccount) OrElse
           tokenAccount <> account Then
            Send(context.Response, 401, Nothing, Nothing)
            Return
        End If

        Dim id As Integer
        If parts.Length = 4 AndAlso parts(3).Equals("maxid", StringComparison.OrdinalIgnoreCase) Then
            SendJson(context.Response, Scan().Count)
        ElseIf parts.Length = 4 AndAlso Integer.TryParse(parts(3), id) Then
            Dim entry = NextFile(id)
            If entry Is Nothing Then
                Send(context.Response, 404, Nothing, Nothing)
            Else
                SendJson(context.Response, Convert.ToBase64String(Payload(entry)))
            End If
        ElseIf parts.Length = 5 AndAlso Integer.TryParse(parts(3), id) AndAlso parts(4).Equals("info", StringComparison.OrdinalIgnoreCase) Then
            Dim entry = FileWithID(id)
            If entry Is Nothing Then
                Send(context.Response, 404, Nothing, Nothing)
            Else
                SendJson(context.Response, New Dictionary(Of String, Object) From {{"LocationName", entry.LocationName}})
            End If
        Else
            Send(context.Response, 404, Nothing, Nothing)
        End If
    End Sub

    Private Shared Sub SendJson(response As HttpListenerResponse, value As Object)
        Send(response, 200, "application/json; charset=utf-8", Encoding.UTF8.GetBytes(New JavaScriptSerializer().Serialize(value)))
    End Sub

    ' ---- SOAP 1.1, document/literal wrapped ----

    ''' <summary>Takes the operation name and its parameters (by element name); returns the content of
    ''' the response element (Nothing for none) or throws for a SOAP fault.</summary>
    Private Delegate Function SoapOperation(operation As String, parameters As Dictionary(Of String, String)) As Object

    Private Shared Sub AnswerSoap(response As HttpListenerResponse, body As Byte(), operation As SoapOperation)
        Dim status = 200
        Dim content As XElement
        Try
            Dim request = XDocument.Load(New MemoryStream(body)).Root.Element(SoapNs + "Body").Elements().First()
            If request.Name.Namespace <> ServiceNs Then Throw New ApplicationException($"Unknown operation {request.Name}.")
            Dim parameters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each parameter In request.Elements()
                parameters(parameter.Name.LocalName) = parameter.Value
            Next
            Dim name = request.Name.LocalName
            content = New XElement(ServiceNs + (name & "Response"), operation(name, parameters))
        Catch ex As Exception
            status = 500
            content = New XElement(SoapNs + "Fault",
                New XElement("faultcode", "soap:Server"),
                New XElement("faultstring", ex.Message),
                New XElement("detail"))
        End Try
        Dim envelope As New XDocument(New XElement(SoapNs + "Envelope",
            New XAttribute(XNamespace.Xmlns + "soap", SoapNs.NamespaceName),
            New XAttribute(XNamespace.Xmlns + "xsi", "http://www.w3.org/2001/XMLSchema-instance"),
            New XAttribute(XNamespace.Xmlns + "xsd", "http://www.w3.org/2001/XMLSchema"),
            New XElement(SoapNs + "Body", content)))
        Using buffer As New MemoryStream()
            Using writer = XmlWriter.Create(buffer, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                envelope.Save(writer)
            End Using
            Send(response, status, "text/xml; charset=utf-8", buffer.ToArray())
        End Using
    End Sub

    Private Shared Function ValueOf(parameters As Dictionary(Of String, String), name As String) As String
        Dim value As String = Nothing
        parameters.TryGetValue(name, value)
        Return value
    End Function

    Private Function ArchiveOperation(operation As String, parameters As Dictionary(Of String, String)) As Object
        Dim loggedIn = ValueOf(parameters, "accountID") = accountID AndAlso
                       ValueOf(parameters, "username") = username AndAlso
                       DecryptPassword(ValueOf(parameters, "password")) = password
        If operation = "TestConnection" Then Return New XElement(ServiceNs + "TestConnectionResult", loggedIn)
        If Not loggedIn Then Throw New ApplicationException("Login failed.")
        Select Case operation
            Case "GetArchiveFile"
                Dim entry = NextFile(Integer.Parse(ValueOf(parameters, "lastID")))
                If entry Is Nothing Then Return Nothing
                Dim data = Cryptography.Encrypt(Payload(entry), Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
                Return New XElement(ServiceNs + "GetArchiveFileResult", Convert.ToBase64String(data))
            Case "GetArchiveFileInfo"
                Dim entry = FileWithID(Integer.Parse(ValueOf(parameters, "lastID")))
                If entry Is Nothing Then Return Nothing
                Return New XElement(ServiceNs + "GetArchiveFileInfoResult",
                    If(entry.LocationName Is Nothing, Nothing, New XElement(ServiceNs + "LocationName", entry.LocationName)))
            Case "GetArchiveMaxID"
                Return New XElement(ServiceNs + "GetArchiveMaxIDResult", Scan().Count)
        End Select
        Throw New ApplicationException($"Unknown operation {operation}.")
    End Function

    Private Shared Function DecryptPassword(encrypted As String) As String
        Try
            Dim data = Cryptography.Decrypt(Convert.FromBase64String(encrypted), Cryptography.passPhrase, Cryptography.saltValue, Cryptography.initVector, Cryptography.keySize)
            Return Encoding.Unicode.GetString(data)
        Catch
            Return Nothing
        End Try
    End Function

    Private Function UpgradeOperation(operation As String, parameters As Dictionary(Of String, String)) As Object
        Dim major = Byte.Parse(ValueOf(parameters, "major"))
        Dim minor = Byte.Parse(ValueOf(parameters, "minor"))
        Dim offered = UpgradeVersion IsNot Nothing AndAlso ValueOf(parameters, "applicationTitle") = UpgradeTitle
        Select Case operation
            Case "IsApplicationUpgradeAvailable"
                Dim available = offered AndAlso New Version(UpgradeVersion.Major, UpgradeVersion.Minor) > New Version(major, minor)
                Return New XElement(ServiceNs + "IsApplicationUpgradeAvailableResult", available)
            Case "GetApplicationUpgrade"
                If Not offered Then Return {New XElement(ServiceNs + "newMajor", major), New XElement(ServiceNs + "newMinor", minor)}
                Return {New XElement(ServiceNs + "GetApplicationUpgradeResult", UpgradeAddress),
                        New XElement(ServiceNs + "newMajor", CByte(UpgradeVersion.Major)),
                        New XElement(ServiceNs + "newMinor", CByte(UpgradeVersion.Minor))}
        End Select
        Throw New ApplicationException($"Unknown operation {operation}.")
    End Function

    ' ---- The https certificate ----

    ''' <summary>Mono's HttpListener reads the certificate of https://localhost:PORT/ from PORT.cer and
    ''' PORT.pvk in ~/.config/.mono/httplistener. One self-signed CN=localhost certificate is made
    ''' (and trusted for this user's Mono clients) the first time, and copied for each port.</summary>
    Private Shared Sub EnsureCertificate(port As Integer)
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener")
        Dim portCer = Path.Combine(folder, $"{port}.cer")
        Dim portPvk = Path.Combine(folder, $"{port}.pvk")
        SyncLock CertificateLock
            If File.Exists(portCer) AndAlso File.Exists(portPvk) Then Return
            Directory.CreateDirectory(folder)
            Dim cer = Path.Combine(folder, "localhost.cer")
            Dim pvk = Path.Combine(folder, "localhost.pvk")
            If Not (File.Exists(cer) AndAlso File.Exists(pvk)) Then
                File.Delete(cer)
                File.Delete(pvk)
                Dim pem = Path.Combine(folder, "localhost.pem")
                Run("makecert", $"-r -n ""CN=localhost"" -sv ""{pvk}"" ""{cer}""")
                Run("openssl", $"x509 -inform der -in ""{cer}"" -out ""{pem}""")
                Run("cert-sync", $"--user ""{pem}""")
            End If
            File.Copy(pvk, portPvk, True)
            File.Copy(cer, portCer, True)
        End SyncLock
    End Sub

    Private Shared Sub Run(program As String, arguments As String)
        Dim info As New ProcessStartInfo(program, arguments) With {
            .UseShellExecute = False,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True}
        Using process = System.Diagnostics.Process.Start(info)
            Dim output = process.StandardOutput.ReadToEndAsync()
            Dim errors = process.StandardError.ReadToEnd()
            process.WaitForExit()
            If process.ExitCode <> 0 Then
                Throw New InvalidOperationException($"{program} {arguments} failed ({process.ExitCode}): {output.Result}{errors}")
            End If
        End Using
    End Sub

End Class
