Imports digiCentralArchiveSync

''' <summary>Start and exit, through the program's own Sub Main.</summary>
<TestFixture>
Public Class StartTests

    <Test>
    Public Sub FirstRunAsksForTheFirstAccountAndCancelEndsTheProgram()
        ' With the settings reset there is no account, so the start asks for one with the Options
        ' dialog.
        ResetSettings()
        Dim optionsSeen As Options = Nothing
        Dim splashVisible As Boolean
        Answer(Function() OpenForm(Of Options)(), Sub(f)
                                                       optionsSeen = DirectCast(f, Options)
                                                       splashVisible = OpenForm(Of SplashScreen)() IsNot Nothing
                                                       ' Cancel on the first-account dialog ends the
                                                       ' program, which lets RunProgram return.
                                                       optionsSeen.butCancel.PerformClick()
                                                   End Sub)
        RunProgram()

        Assert.That(optionsSeen, [Is].Not.Null, "the first-account Options dialog")
        ' The shared setting keeps an empty AccountID and nothing is saved, so the settings are
        ' still the defaults.
        Assert.That(Options.ArchiveSetting.AccountID, [Is].Empty)
        Assert.That(digiCentralArchiveSync.My.MyApplicationSettings.IsDefaults, [Is].True)
    End Sub

    <Test>
    Public Sub WithASavedAccountTheMonitorRunsAndExitStopsIt()
        Dim folder = NewFolder()
        Dim server = StartServer(folder)
        Try
            ' Two saved accounts should give two workers, one for each.
            SaveAccounts(NewAccount(server, NewFolder()), NewAccount(server, NewFolder()))
            Dim workersAtStart As List(Of Syncing) = Nothing
            Dim splash As SplashScreen = Nothing
            Answer(AddressOf MonitoringSplash,
                   Sub(f)
                       workersAtStart = Syncings()
                       splash = DirectCast(f, SplashScreen)
                       ' Exit from the tray menu ends the run.
                       splash.ExitToolStripMenuItem.PerformClick()
                   End Sub)
            RunProgram()

            Assert.That(workersAtStart, [Has].Count.EqualTo(2), "one worker for each saved account")
            ' After exit the tray icon is hidden and no worker's BackgroundWorker is still busy.
            Assert.That(splash.SysTrayIcon.Visible, [Is].False)
            Assert.That(workersAtStart.Select(Function(s) DirectCast(GetPrivate(s, "SyncBackgroundWorker"), ComponentModel.BackgroundWorker).IsBusy), [Has].All.False)
        Finally
            server.Stop()
        End Try
    End Sub

End Class
