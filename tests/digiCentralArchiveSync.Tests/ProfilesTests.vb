Imports digiCentralArchiveSync
Imports AppSettings = digiCentralArchiveSync.My.MyApplicationSettings

''' <summary>The accounts dialog, the About box and the saved settings.</summary>
<TestFixture>
Public Class ProfilesTests

    ''' <summary>
    ''' Each saved account gets its own user and password, so a reload can be checked against "pw"
    ''' plus the ID.
    ''' </summary>
    Private Shared Function Saved(accountID As String) As ArchiveSetting
        Return New ArchiveSetting With {.AccountID = accountID, .Username = "user" & accountID, .Password = "pw" & accountID,
            .ServerURL = "archive.example", .ArchiveFolder = NewFolder()}
    End Function

    <Test>
    Public Sub ListsTheAccountsAndDeleteThenApplySavesTheShorterList()
        SaveAccounts(Saved("1"), Saved("2"))
        Using form As New Profiles()
            form.Show()
            Assert.That(form.ListBox.Items.Cast(Of ArchiveSetting)().Select(Function(a) a.AccountID), [Is].EqualTo({"1", "2"}))
            ' Notifications are on unless the saved settings turn them off.
            Assert.That(form.checkBoxShowNotification.Checked, [Is].True)

            form.ListBox.SelectedIndex = 0
            ' Delete removes the selected first account from the list only. The file changes only
            ' when Apply is clicked.
            form.DeleteToolStripButton.PerformClick()
            form.checkBoxShowNotification.Checked = False
            form.butApply.PerformClick()
            Assert.That(form.butApply.Enabled, [Is].False)
        End Using

        ' Loading the settings file anew shows what Apply actually saved, not what the form holds.
        Dim reloaded = AppSettings.Load()
        Assert.That(reloaded.ArchiveSettings.Cast(Of ArchiveSetting)().Select(Function(a) a.AccountID), [Is].EqualTo({"2"}))
        Assert.That(reloaded.ShowNotifications, [Is].False)
    End Sub

    <Test>
    Public Sub EditGoesThroughTheOptionsDialog()
        SaveAccounts(Saved("1"))
        Using form As New Profiles()
            form.Show()
            form.ListBox.SelectedIndex = 0
            ' The handler fills in the Options dialog that Edit opens and confirms it with OK.
            Answer(Function() OpenForm(Of Options)(), Sub(f)
                                                         Dim options = DirectCast(f, Options)
                                                         options.txtUsername.Text = "edited"
                                                         ' Retrieve all sets LastID to 0, as it does on Apply
                                                         ' in the options tests.
                                                         options.chkRetrieveAll.Checked = True
                                                         options.butOK.PerformClick()
                                                     End Sub)
            form.EditToolStripButton.PerformClick()

            Assert.That(DirectCast(form.ListBox.Items(0), ArchiveSetting).Username, [Is].EqualTo("edited"))
            ' The edited account waits in the list until Apply saves it.
            Assert.That(form.butApply.Enabled, [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub AddGoesThroughTheOptionsDialogAndApplySavesBothAccounts()
        SaveAccounts(Saved("1"))
        Dim added = NewFolder()
        Using form As New Profiles()
            form.Show()
            Answer(Function() OpenForm(Of Options)(), Sub(f)
                                                         Dim options = DirectCast(f, Options)
                                                         options.txtAccountID.Text = "2"
                                                         options.txtUsername.Text = "user2"
                                                         options.txtServerURL.Text = "archive.example"
                                                         options.txtArchiveFolder.Text = added
                                                         options.chkRetrieveAll.Checked = True
                                                         options.butOK.PerformClick()
                                                     End Sub)
            form.AddToolStripButton.PerformClick()
            ' Refresh makes the list draw its items, which fills the private hotspots with each
            ' item's folder link.
            form.Refresh()

            Assert.That(form.ListBox.Items.Cast(Of ArchiveSetting)().Select(Function(a) a.AccountID), [Is].EqualTo({"1", "2"}))
            ' Index 1 is the link of the second item, the newly added one.
            Dim link = DirectCast(GetPrivate(form, "hotspots"), Rectangle())(1)
            Assert.That(link.IsEmpty, [Is].False, "the new item's folder link is drawn")
            Dim shown As String = Nothing
            Answer(AddressOf OpenMessageBox, Sub(box)
                                                 shown = MessageText(box)
                                                 box.Close()
                                             End Sub)
            ' The ListBox has no click by point, so the protected OnMouseClick is invoked by
            ' reflection. The link rectangle is relative to its item, so the item's top is added
            ' to its Y. The extra pixel puts the point inside the rectangle.
            GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.ListBox,
                {New MouseEventArgs(MouseButtons.Left, 1, link.X + 1, form.ListBox.GetItemRectangle(1).Y + link.Y + 1, 0)})
            ' The captured box text names the added folder, which shows the link works from the
            ' list before anything is saved.
            Assert.That(shown, [Does].Contain(added), "the link opens the new account's folder, not yet saved")
            form.butApply.PerformClick()
        End Using

        Dim reloaded = AppSettings.Load()
        Assert.That(reloaded.ArchiveSettings.Cast(Of ArchiveSetting)().Select(Function(a) a.AccountID), [Is].EqualTo({"1", "2"}))
    End Sub

    <Test>
    Public Sub WhatOneRunSavesTheNextLoadReads()
        ' With the settings reset, IsDefaults reports True until something is saved.
        ResetSettings()
        Assert.That(AppSettings.IsDefaults, [Is].True)
        ' The in-memory settings are changed directly and then saved, as a run would do.
        Dim settings = digiCentralArchiveSync.My.MyApplicationSettingsProperty.ApplicationSettings
        Dim account = Saved("9")
        account.LastID = 17
        account.ProxyPassword = "proxy secret"
        settings.ArchiveSettings.Add(account)
        settings.ShowNotifications = False
        settings.NextCheckForUpdates = New Date(2030, 1, 2)
        settings.DoNotAskVersion = New Version(3, 7)
        ' Saving writes the file, after which IsDefaults is False.
        AppSettings.SaveSettings()
        Assert.That(AppSettings.IsDefaults, [Is].False)

        Dim reloaded = AppSettings.Load()
        ' Single also checks that exactly one account came back.
        Dim reloadedAccount = DirectCast(reloaded.ArchiveSettings.Cast(Of ArchiveSetting)().Single(), ArchiveSetting)
        ' The password and proxy password read back as typed, even though the file holds them
        ' protected.
        Assert.That({reloadedAccount.AccountID, reloadedAccount.Password, reloadedAccount.ProxyPassword}, [Is].EqualTo({"9", "pw9", "proxy secret"}))
        Assert.That(reloadedAccount.LastID, [Is].EqualTo(17))
        Assert.That(reloaded.ShowNotifications, [Is].False)
        Assert.That(reloaded.NextCheckForUpdates, [Is].EqualTo(New Date(2030, 1, 2)))
        Assert.That(reloaded.DoNotAskVersion, [Is].EqualTo(New Version(3, 7)))
        Assert.That(File.ReadAllText(AppSettings.FileName), [Does].Not.Contain("pw9"), "the password is stored protected")
    End Sub

    <Test>
    Public Sub TheAboutItemShowsTitleVersionAndCopyright()
        Using splash As New SplashScreen()
            ' The About item opens the About box, which the test finds among the open forms.
            splash.AboutToolStripMenuItem.PerformClick()
            Dim about = OpenForm(Of AboutBox)()
            Assert.That(about, [Is].Not.Null)
            Dim info = digiCentralArchiveSync.My.MyProject.Application.Info
            Assert.That({about.LabelProductName.Text, about.LabelCopyright.Text}, [Is].EqualTo({info.Title, info.Copyright}))
            Assert.That(about.LabelVersion.Text, [Does].Contain(info.Version.ToString()))
            about.OKButton.PerformClick()
            ' OK closes the box; the test waits until it has gone from the open forms.
            Assert.That(WaitFor(Function() OpenForm(Of AboutBox)() Is Nothing), [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub OptionsChosenAgainLeavesTheOpenAccountsDialogAndClosingItRestartsTheMonitor()
        Dim server = StartServer(NewFolder())
        Try
            SaveAccounts(NewAccount(server, NewFolder()))
            Dim splash As SplashScreen = Nothing
            Dim secondClick As Exception = Nothing
            Dim profilesOpen As Integer
            Dim workersAfter As List(Of Syncing) = Nothing
            ' This handler runs while the splash handler's own click of Options has the dialog
            ' open. It clicks Options a second time, records any exception and how many Profiles
            ' dialogs are visible, then cancels.
            Answer(Function() OpenForm(Of Profiles)(),
                   Sub(f)
                       Try
                           splash.OptionsToolStripMenuItem.PerformClick()
                       Catch ex As Exception
                           secondClick = ex
                       End Try
                       profilesOpen = Application.OpenForms.OfType(Of Profiles)().Count(Function(p) p.Visible)
                       DirectCast(f, Profiles).butCancel.PerformClick()
                   End Sub)
            ' This handler keeps the splash for the Profiles handler, clicks Options and then
            ' exits the program.
            Answer(AddressOf MonitoringSplash,
                   Sub(f)
                       splash = DirectCast(f, SplashScreen)
                       Dim workersBefore = Syncings()
                       splash.OptionsToolStripMenuItem.PerformClick()
                       ' A new list, compared by reference, stands for a restarted monitor.
                       ' Otherwise workersAfter stays Nothing and the count assert fails.
                       If Syncings() IsNot workersBefore Then workersAfter = Syncings()
                       splash.ExitToolStripMenuItem.PerformClick()
                   End Sub)
            ' RunProgram returns once the splash handler has clicked Exit.
            RunProgram()

            Assert.That(secondClick, [Is].Null)
            Assert.That(profilesOpen, [Is].EqualTo(1), "the accounts dialog stays open, once")
            ' One saved account gives one worker after the restart.
            Assert.That(workersAfter, [Has].Count.EqualTo(1), "the monitor runs again after the dialog")
        Finally
            server.Stop()
        End Try
    End Sub

End Class
