Imports digiCentralArchiveSync
Imports digiCentralArchiveSync.ObveRix.Utilities
Imports AppSettings = digiCentralArchiveSync.My.MyApplicationSettings

''' <summary>The upgrade check, automatic and from the Upgrades item, and the upgrade box's answers.</summary>
<TestFixture>
Public Class UpgradeTests

    ''' <summary>
    ''' Shared by SetUp, the tests and TearDown; one test replaces it with a new server, so TearDown
    ''' stops whichever server was started last.
    ''' </summary>
    Private server As ArchiveServer.StubServer

    <SetUp>
    Public Sub OfferANewerVersion()
        server = StartServer(NewFolder())
        Dim info = digiCentralArchiveSync.My.MyProject.Application.Info
        server.UpgradeTitle = info.Title
        ' The offered version is one minor step above the running program's, so the check sees it
        ' as newer; for example, a program at 2.3 is offered 2.4.
        server.UpgradeVersion = New Version(info.Version.Major, info.Version.Minor + 1)
        server.UpgradeAddress = "https://localhost/upgrade.exe"
        ' This overrides the closed port set by NoUpgradeService, so the upgrade check reaches
        ' this stub over plain HTTP.
        SetUpgradeService($"http://localhost:{server.HttpPort}/Upgrades/Service.asmx")
    End Sub

    <TearDown>
    Public Sub StopTheService()
        server.Stop()
        ' Points the check back at a closed port, so a later test cannot reach this stopped
        ' service.
        SetUpgradeService($"http://localhost:{FreePort()}/Upgrades/Service.asmx")
    End Sub

    ''' <summary>
    ''' Starts the program with one saved account, runs whenMonitoring once the monitor runs, and
    ''' exits once done says so and no upgrade check is under way.
    ''' </summary>
    Private Sub RunProgramWith(nextCheck As Date, whenMonitoring As Action(Of SplashScreen), done As Func(Of Boolean))
        ' SaveAccounts resets the settings first, so every run starts with exactly this one
        ' account.
        SaveAccounts(NewAccount(server, NewFolder()))
        ' A past date such as Date.MinValue makes the automatic check due at start; the tests that
        ' use the Upgrades item pass tomorrow instead.
        digiCentralArchiveSync.My.MyApplicationSettingsProperty.ApplicationSettings.NextCheckForUpdates = nextCheck
        ' Saved a second time because SaveAccounts had already written the file before the date
        ' was set.
        AppSettings.SaveSettings()
        ' Must be registered before RunProgram, which blocks until the program ends; the timer
        ' then fires inside Main's message loop.
        Answer(AddressOf MonitoringSplash,
               Sub(f)
                   whenMonitoring(DirectCast(f, SplashScreen))
                   ' Exit waits until isInEvent is false, so a running upgrade check is not cut
                   ' short; this Answer gives up after a minute, and RunProgram's watchdog ends
                   ' the program after two.
                   Answer(Function() If(done() AndAlso Not CBool(GetPrivate(f, "isInEvent")), f, Nothing),
                          Sub(splash) DirectCast(splash, SplashScreen).ExitToolStripMenuItem.PerformClick())
               End Sub)
        RunProgram()
    End Sub

    Private Function NewerVersion() As String
        ' The minor number is padded to two digits, so version 3.5 is expected as "3.05" in the
        ' prompt.
        Return String.Format("{0}.{1:00}", server.UpgradeVersion.Major, server.UpgradeVersion.Minor)
    End Function

    <Test>
    Public Sub TheUpgradesItemOffersTheNewVersionAndCancelSkipsIt()
        Dim prompt As String = Nothing
        Answer(Function() OpenForm(Of SoftwareUpgrade)(), Sub(box)
                                                              prompt = DirectCast(box, SoftwareUpgrade).Prompt
                                                              ' The box is ticked before Cancel, so the test can
                                                              ' assert below that the offered version is stored as
                                                              ' DoNotAskVersion.
                                                              DirectCast(GetPrivate(box, "checkDoNotAsk"), CheckBox).Checked = True
                                                              DirectCast(box, SoftwareUpgrade).buttonCancel.PerformClick()
                                                          End Sub)
        RunProgramWith(Date.Now.AddDays(1), Sub(splash) splash.UpgradesToolStripMenuItem.PerformClick(), Function() prompt IsNot Nothing)

        Assert.That(prompt, [Does].Contain(NewerVersion()))
        Assert.That(AppSettings.Load().DoNotAskVersion, [Is].EqualTo(server.UpgradeVersion), "that version is skipped")
    End Sub

    <Test>
    Public Sub TheAutomaticCheckOffersTheUpgradeAndRemindWaitsUntilTomorrow()
        Dim offered As Boolean
        Answer(Function() OpenForm(Of SoftwareUpgrade)(), Sub(box)
                                                              offered = True
                                                              DirectCast(box.Controls.Find("buttonRemind", True).Single(), Button).PerformClick()
                                                          End Sub)
        ' No action is needed once monitoring starts, because the due automatic check opens the
        ' box by itself.
        RunProgramWith(Date.MinValue, Sub(splash) Return, Function() offered)

        Assert.That(offered, [Is].True)
        ' Remind moves the next check to midnight after today.
        Assert.That(AppSettings.Load().NextCheckForUpdates, [Is].EqualTo(Date.Today.AddDays(1)))
    End Sub

    <Test>
    Public Sub DownloadOpensNothingButAWebAddress()
        ' This address is not a web address; the test expects it to be shown in a message, not
        ' started.
        server.UpgradeAddress = "/bin/false"
        Dim shown As String = Nothing
        Answer(Function() OpenForm(Of SoftwareUpgrade)(), Sub(box)
                                                              ' Registered before the click, because the message
                                                              ' box may open modally while Download is still being
                                                              ' handled.
                                                              Answer(AddressOf OpenMessageBox, Sub(message)
                                                                                                   shown = MessageText(message)
                                                                                                   message.Close()
                                                                                               End Sub)
                                                              box.AcceptButton.PerformClick()
                                                          End Sub)
        RunProgramWith(Date.MinValue, Sub(splash) Return, Function() shown IsNot Nothing)

        Assert.That(shown, [Does].Contain("/bin/false"))
    End Sub

    <Test>
    Public Sub TheServiceIsAskedWithNoAccountSaved()
        ' No account is saved, yet the service call alone must still report the upgrade.
        ResetSettings()
        Dim info = digiCentralArchiveSync.My.MyProject.Application.Info
        Assert.That(New UpgradeService().IsApplicationUpgradeAvailable(info.Title, CByte(info.Version.Major), CByte(info.Version.Minor)), [Is].True)
    End Sub

    <Test>
    Public Sub AnUpgradeCheckAskedForShowsWhyTheServiceFailed()
        ' The address still points at this stopped port, so the check fails; a fresh server below
        ' serves only the account login.
        server.Stop()
        Dim shown As String = Nothing
        Answer(AddressOf OpenMessageBox, Sub(message)
                                             shown = MessageText(message)
                                             message.Close()
                                         End Sub)
        server = StartServer(NewFolder())
        RunProgramWith(Date.Now.AddDays(1), Sub(splash) splash.UpgradesToolStripMenuItem.PerformClick(), Function() shown IsNot Nothing)

        Assert.That(shown, [Is].Not.Empty)
    End Sub

End Class
