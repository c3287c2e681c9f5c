Imports digiCentralArchiveSync
Imports AppSettings = digiCentralArchiveSync.My.MyApplicationSettings

''' <summary>The sync of each account, its popup, its error and Check now.</summary>
<TestFixture>
Public Class SyncingTests

    ''' <summary>
    ''' Each test that needs a server starts it; the teardown stops it only if it was set.
    ''' </summary>
    Private server As ArchiveServer.StubServer
    Private serverFolder As String
    Private trayIcon As NotifyIcon

    <SetUp>
    Public Sub ServeAFolder()
        serverFolder = NewFolder()
        ' A fresh tray icon for each test is handed to the monitor; one test swaps in the splash's
        ' own icon.
        trayIcon = New NotifyIcon()
    End Sub

    <TearDown>
    Public Sub StopAll()
        ' The monitor is stopped first, so its workers end before the server and the icon they use
        ' go away.
        SyncingController.StopMonitor()
        trayIcon.Dispose()
        If server IsNot Nothing Then server.Stop()
    End Sub

    ''' <summary>Saves the account and starts the monitor, as the splash does.</summary>
    Private Function StartSyncing(account As ArchiveSetting) As Syncing
        SaveAccounts(account)
        SyncingController.StartMonitor(trayIcon)
        ' Single checks that the saved account gave exactly one worker.
        Return Syncings().Single()
    End Function

    ''' <summary>The popups on screen; the workers open and close theirs meanwhile.</summary>
    Private Shared Function VisiblePopups() As List(Of PopupNotifier)
        Try
            ' Workers open and close popups while this enumerates the open forms, which can raise
            ' InvalidOperationException. The empty list then lets the caller's next check try
            ' again.
            Return Application.OpenForms.OfType(Of PopupNotifier)().Where(Function(p) p.Visible).ToList()
        Catch ex As InvalidOperationException
            Return New List(Of PopupNotifier)
        End Try
    End Function

    ''' <summary>The LastID in the settings file, read once the worker has saved it.</summary>
    Private Shared Function SavedLastID() As Integer
        ' Reading the file rather than memory shows that the worker saved LastID.
        Return DirectCast(AppSettings.Load().ArchiveSettings(0), ArchiveSetting).LastID
    End Function

    <Test>
    Public Sub EveryFileIsFetchedOverRestNamedByTheAccountsConventionWithAPopup()
        WriteFile(serverFolder, "a.ddd", Card(1, "DRV0000000001000"))
        WriteFile(serverFolder, "b.ddd", Card(2, "WSC0000000002000"))
        WriteFile(serverFolder, "c.ddd", VehicleUnit("WDB9634031L123456"))
        server = StartServer(serverFolder)
        Dim archive = NewFolder()
        Dim account = NewAccount(server, archive)
        ' Convention 1 starts names with a Driver, Workshop or Vehicle prefix and ends them with
        ' the card or vehicle ID, as the expected names show.
        account.NamingConvention = 1

        Dim popupTexts As New HashSet(Of String)
        Dim sync = StartSyncing(account)
        ' Popups come and go, so each check records every visible one's action and stage. A
        ' completed stage with an empty action ends the wait, with 60 as the limit.
        Dim done = WaitFor(Function()
                               For Each popup In VisiblePopups()
                                   popupTexts.Add(popup.CurrentAction & "|" & popup.CurrentStage)
                               Next
                               Return popupTexts.Contains("|" & digiCentralArchiveSync.My.Resources.ArchiveCompleted)
                           End Function, 60)

        Assert.That(done, [Is].True, "the popup ends with completed")
        Assert.That(Directory.GetFiles(archive).Select(Function(f) Path.GetFileName(f)), [Is].EquivalentTo({
            "Driver_20240315143005_DRV0000000001000.ddd", "Workshop_20240315143005_WSC0000000002000.ddd", "Vehicle_20240315143005_WDB9634031L123456.ddd"}))
        ' The vehicle unit popup shows the ArchiveVehicleUnit action with the file name as its
        ' stage.
        Assert.That(popupTexts, Has.Member(digiCentralArchiveSync.My.Resources.ArchiveVehicleUnit & "|Vehicle_20240315143005_WDB9634031L123456.ddd"))
        ' Three files fetched leave LastID at 3.
        Assert.That(SavedLastID(), [Is].EqualTo(3))
        Assert.That(sync.ErrorMessage, [Is].Null)
    End Sub

    <Test>
    Public Sub OverSoapFilesGoIntoTheirLocationFoldersQuietlyAndThenTheAccountWaits()
        WriteFile(serverFolder, "Depot A/a.ddd", Card(1, "DRV0000000001000"))
        ' A location of "..." becomes the folder "___" in the archive, as the assert below shows.
        WriteFile(serverFolder, ".../b.ddd", Card(4, "COM0000000003000"))
        WriteFile(serverFolder, "c.ddd", VehicleUnit("WDB9634031L123456"))
        ' With rest off, this account syncs over SOAP.
        server = StartServer(serverFolder, rest:=False)
        Dim archive = NewFolder()
        Dim account = NewAccount(server, archive)
        ' Each file goes under a folder named by its location; the vehicle unit, which is at the
        ' server's root, lands in the archive's root.
        account.UseLocationInPath = True
        ' Convention 2 puts the ID first and ends with the kind in capitals and .TGD.
        account.NamingConvention = 2
        SaveAccounts(account)
        ' Notifications are switched off in the in-memory settings after the account was saved.
        digiCentralArchiveSync.My.MyApplicationSettingsProperty.ApplicationSettings.ShowNotifications = False

        SyncingController.StartMonitor(trayIcon)
        Dim sync = Syncings().Single()
        Dim popupShown = False
        Assert.That(WaitFor(Function()
                                popupShown = popupShown OrElse VisiblePopups().Any()
                                Return Directory.GetFiles(archive, "*", SearchOption.AllDirectories).Length = 3
                            End Function, 40), [Is].True)
        Assert.That(popupShown, [Is].False, "notifications are off")
        ' After the three files, a poll finds nothing and the next attempt moves more than 1.2
        ' seconds ahead.
        Assert.That(WaitFor(Function() sync.NextAttempt > Date.Now.AddSeconds(1.2)), [Is].True, "an empty poll backs off")

        Assert.That(File.Exists(Path.Combine(archive, "Depot A", "DRV0000000001000_15-03-2024_143005_DRIVER.TGD")), [Is].True)
        Assert.That(File.Exists(Path.Combine(archive, "___", "COM0000000003000_15-03-2024_143005_COMPANY.TGD")), [Is].True)
        ' The vehicle unit is stored byte for byte as served.
        Assert.That(File.ReadAllBytes(Path.Combine(archive, "WDB9634031L123456_15-03-2024_143005_VEHICLE.TGD")), [Is].EqualTo(VehicleUnit("WDB9634031L123456")))
        Assert.That(sync.ErrorMessage, [Is].Null)
        Assert.That(SavedLastID(), [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub AnUnknownFileSetsTheErrorUntilItIsFixedAndCheckNowPollsAtOnce()
        WriteFile(serverFolder, "a.ddd", Text.Encoding.ASCII.GetBytes("not a tachograph file"))
        server = StartServer(serverFolder)
        Dim archive = NewFolder()
        Dim splash As New SplashScreen()
        trayIcon = splash.SysTrayIcon
        Dim sync = StartSyncing(NewAccount(server, archive))

        Assert.That(WaitFor(Function() sync.ErrorMessage IsNot Nothing), [Is].True)
        ' Pushing the next automatic poll an hour out means the fixed file below can only arrive
        ' through Check now.
        sync.NextAttempt = Date.Now.AddHours(1)
        Assert.That(sync.ErrorMessage.Message, [Is].EqualTo(digiCentralArchiveSync.My.Resources.ArchiveFileUnknown))
        ' The tray icon is compared with the error resource by size.
        Assert.That(trayIcon.Icon.Size, [Is].EqualTo(digiCentralArchiveSync.My.Resources.RetrieveError.Size), "the error icon")
        ' The unknown file is neither archived nor counted, so LastID stays 0 and the archive
        ' stays empty.
        Assert.That(SavedLastID(), [Is].EqualTo(0))
        Assert.That(Directory.GetFiles(archive), [Is].Empty)

        ' The menu is shown and closed first, so the Error item is checked as it stands once the
        ' menu has opened.
        splash.SysTrayIconContextMenuStrip.Show(0, 0)
        Assert.That(splash.ErrorToolStripMenuItem.Available, [Is].True, "the Error item")
        splash.SysTrayIconContextMenuStrip.Close()
        Dim shown As String = Nothing
        Answer(AddressOf OpenMessageBox, Sub(box)
                                             shown = MessageText(box)
                                             box.Close()
                                         End Sub)
        ' Clicking Error shows the stored message in a box, which the handler captures.
        splash.ErrorToolStripMenuItem.PerformClick()
        Assert.That(shown, [Does].Contain(digiCentralArchiveSync.My.Resources.ArchiveFileUnknown))

        ' Replacing the file with a driver card clears the error at the next poll.
        WriteFile(serverFolder, "a.ddd", Card(1, "DRV0000000001000"))
        splash.CheckNowToolStripMenuItem.PerformClick()
        ' This account sets no naming convention, and the name takes the C_ form with a .DDD
        ' suffix.
        Assert.That(WaitFor(Function() File.Exists(Path.Combine(archive, "C_DRV0000000001000_20240315_1430.DDD")), 10), [Is].True, "Check now polls at once")
        Assert.That(WaitFor(Function() trayIcon.Icon.Size = digiCentralArchiveSync.My.Resources.Retrieve.Size), [Is].True, "the normal icon once clear")
        splash.Dispose()
    End Sub

    <Test>
    Public Sub AFailingAccountBacksOffByHalfAgainEachTime()
        server = StartServer(serverFolder)
        Dim account = NewAccount(server, NewFolder())
        ' A wrong password makes the login fail on every poll.
        account.Password = "wrong"
        Dim sync = StartSyncing(account)

        Assert.That(WaitFor(Function() sync.ErrorMessage IsNot Nothing AndAlso sync.NextAttempt > Date.Now), [Is].True)
        Assert.That(sync.ErrorMessage.Message, [Is].EqualTo(digiCentralArchiveSync.My.Resources.LoginFailed))
        Dim firstWait = (sync.NextAttempt - Date.Now).TotalSeconds
        Dim firstAttempt = sync.NextAttempt
        Assert.That(WaitFor(Function() sync.NextAttempt <> firstAttempt), [Is].True)
        Dim secondWait = (sync.NextAttempt - Date.Now).TotalSeconds

        ' Each failure lengthens the wait by half: a first wait of 1.5 seconds becomes 2.25
        ' seconds. The ranges allow for the time between setting NextAttempt and reading it.
        Assert.That(firstWait, [Is].InRange(1.0, 1.5))
        Assert.That(secondWait, [Is].InRange(1.75, 2.25))
    End Sub

End Class
