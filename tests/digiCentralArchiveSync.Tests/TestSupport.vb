Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports ArchiveServer
Imports AppSettings = digiCentralArchiveSync.My.MyApplicationSettings

<Assembly: Apartment(ApartmentState.STA)>

''' <summary>
''' What the tests share: tachograph files to serve, a stub server on free ports, fresh saved
''' settings, and waiting or answering dialogs while this thread's messages are pumped.
''' </summary>
Friend Module TestSupport

    Public Const Account As String = "1000"
    Public Const User As String = "demo"
    Public Const Password As String = "secret"

    ''' <summary>A card download: its identification (0520h) after its application identification (0501h).</summary>
    Public Function Card(cardType As Byte, number As String) As Byte()
        Dim files As New List(Of Byte)
        files.AddRange(ElementaryFile(&H501, New Byte() {cardType, 0, 1}))
        files.AddRange(ElementaryFile(&H520, New Byte() {17}.Concat(Text.Encoding.ASCII.GetBytes(number)).Concat(New Byte(47) {}).ToArray()))
        Return files.ToArray()
    End Function

    ''' <summary>A vehicle unit overview transfer: two certificates, then the VIN.</summary>
    Public Function VehicleUnit(vin As String) As Byte()
        Return New Byte() {&H76, &H1}.Concat(New Byte(387) {}).Concat(Text.Encoding.ASCII.GetBytes(vin)).Concat(New Byte(9) {}).ToArray()
    End Function

    Private Function ElementaryFile(id As Integer, data As Byte()) As Byte()
        Return New Byte() {CByte(id >> 8), CByte(id And &HFF), 0, CByte(data.Length >> 8), CByte(data.Length And &HFF)}.Concat(data).ToArray()
    End Function

    Public Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "archive-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Sub WriteFile(folder As String, relativePath As String, content As Byte())
        Dim fullPath = Path.Combine(folder, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
        File.WriteAllBytes(fullPath, content)
        File.SetLastWriteTimeUtc(fullPath, New Date(2024, 3, 15, 14, 30, 5, DateTimeKind.Utc))
    End Sub

    ''' <summary>Points the upgrade check at the given address.</summary>
    Public Sub SetUpgradeService(address As String)
        digiCentralArchiveSync.My.MySettings.Default("digiCentral_Archive_Sync_digiCentral_Upgrades_Service") = address
    End Sub

    Public Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>The stub archive server for the test account, serving folder.</summary>
    Public Function StartServer(folder As String, Optional rest As Boolean = True) As StubServer
        Dim server As New StubServer(Account, User, Password, folder) With {.HttpsPort = FreePort(), .HttpPort = FreePort(), .Rest = rest}
        server.Start()
        Return server
    End Function

    Public Function NewAccount(server As StubServer, archiveFolder As String) As ArchiveSetting
        Return New ArchiveSetting With {.AccountID = Account, .Username = User, .Password = Password,
            .ServerURL = "localhost:" & server.HttpsPort, .ArchiveFolder = archiveFolder}
    End Function

    ''' <summary>Forgets the loaded settings and deletes their file, as on a first run.</summary>
    Public Sub ResetSettings()
        If File.Exists(AppSettings.FileName) Then File.Delete(AppSettings.FileName)
        SetShared(GetType(AppSettings), "_isDefaults", True)
        SetShared(GetType(AppSettings).Assembly.GetType("digiCentralArchiveSync.My.MyApplicationSettingsProperty"), "_applicationSettings", Nothing)
    End Sub

    ''' <summary>Saves the given accounts as the program's settings.</summary>
    Public Sub SaveAccounts(ParamArray accounts As ArchiveSetting())
        ResetSettings()
        Dim settings = digiCentralArchiveSync.My.MyApplicationSettingsProperty.ApplicationSettings
        settings.ArchiveSettings = New ArrayList(accounts)
        AppSettings.SaveSettings()
    End Sub

    ''' <summary>A private field, or the property behind a WithEvents field.</summary>
    Public Function GetPrivate(target As Object, name As String) As Object
        Const flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim field = target.GetType().GetField(name, flags)
        If field IsNot Nothing Then Return field.GetValue(target)
        Return target.GetType().GetProperty(name, flags).GetValue(target)
    End Function

    Public Function GetShared(type As Type, name As String) As Object
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Private Sub SetShared(type As Type, name As String, value As Object)
        type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    ''' <summary>The Syncing of each account while the monitor runs.</summary>
    Public Function Syncings() As List(Of Syncing)
        Return DirectCast(GetShared(GetType(SyncingController), "Syncings"), List(Of Syncing))
    End Function

    ''' <summary>Pumps this thread's messages until condition holds or the time is up.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Double = 20) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>The splash once the monitor runs: hidden, with its upgrade timer on.</summary>
    Public Function MonitoringSplash() As Form
        Return Application.OpenForms.OfType(Of SplashScreen)().FirstOrDefault(
            Function(f) Not f.Visible AndAlso DirectCast(GetPrivate(f, "timerSoftwareUpgrade"), Windows.Forms.Timer).Enabled)
    End Function

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>The text of a message box that Mono's MessageBox shows.</summary>
    Public Function MessageText(box As Form) As String
        Return CStr(GetPrivate(box, "msgbox_text"))
    End Function

    Public Function OpenMessageBox() As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
    End Function

    ''' <summary>
    ''' Runs answerWith once on this thread as soon as find returns a form, also inside a modal
    ''' loop; after a minute without one it gives up, so that it cannot answer another test.
    ''' </summary>
    Public Sub Answer(find As Func(Of Form), answerWith As Action(Of Form))
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        Dim deadline = Date.Now.AddMinutes(1)
        AddHandler timer.Tick, Sub()
                                   Dim form = find()
                                   If form IsNot Nothing OrElse Date.Now > deadline Then timer.Stop()
                                   If form IsNot Nothing Then answerWith(form)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Runs the program's own Sub Main. A program still running after two minutes is ended, so
    ''' that a program that never ends fails its test instead of hanging the run.
    ''' </summary>
    Public Sub RunProgram()
        Dim watchdog As New Windows.Forms.Timer With {.Interval = 120000}
        AddHandler watchdog.Tick, Sub()
                                      watchdog.Stop()
                                      Application.Exit()
                                  End Sub
        watchdog.Start()
        digiCentralArchiveSync.My.MyApplication.Main(New String() {})
        watchdog.Stop()
    End Sub

End Module

''' <summary>No test reaches an upgrade service it did not start: by default the check finds none.</summary>
<SetUpFixture>
Public Class NoUpgradeService
    <OneTimeSetUp>
    Public Sub PointAtAClosedPort()
        SetUpgradeService($"http://localhost:{FreePort()}/Upgrades/Service.asmx")
    End Sub
End Class
