Imports digiCentralArchiveSync

''' <summary>An account's options, Apply and Test connection, through the form's handlers.</summary>
<TestFixture>
Public Class OptionsTests

    ''' <summary>
    ''' The form under test: each test shows a new one through ShowOptions, and the teardown
    ''' disposes it.
    ''' </summary>
    Private form As Options
    ''' <summary>
    ''' Only the tests that need a live archive server set this, so the teardown checks it before
    ''' stopping it.
    ''' </summary>
    Private server As ArchiveServer.StubServer

    ''' <summary>Shows the Options form for setting, as Profiles and the splash do.</summary>
    Private Function ShowOptions(setting As ArchiveSetting) As Options
        ' The shared setting is assigned before New so the form opens on this account, and Apply
        ' writes back into the same object that the asserts read.
        Options.ArchiveSetting = setting
        form = New Options()
        form.Show()
        Return form
    End Function

    <TearDown>
    Public Sub CloseAll()
        form.Dispose()
        ' Stopping the server in the teardown rather than in the test body releases its port even
        ' when an assert fails.
        If server IsNot Nothing Then server.Stop()
    End Sub

    ''' <summary>
    ''' Arranges for the next message box to be answered with result and returns a reader for its
    ''' text. The reader gives Nothing until the box has appeared, so tests that trigger a
    ''' background request wait for it to become non-Nothing.
    ''' </summary>
    Private Shared Function AnswerMessage(result As DialogResult) As Func(Of String)
        Dim shown As String = Nothing
        ' The handler writes into shown, a local captured by both lambdas; that is how the box
        ' text reaches the returned function.
        Answer(AddressOf OpenMessageBox, Sub(box)
                                             shown = MessageText(box)
                                             box.DialogResult = result
                                         End Sub)
        Return Function() shown
    End Function

    <Test>
    Public Sub ShowsTheAccountAndApplyStoresTheEditedValues()
        Dim archive = NewFolder()
        Dim setting As New ArchiveSetting With {.AccountID = "7", .Username = "someone", .Password = "pw", .ServerURL = "archive.example",
            .ServerSSL = False, .NamingConvention = 2, .ArchiveFolder = archive, .LastID = 42}
        ShowOptions(setting)
        Assert.That({form.txtAccountID.Text, form.txtUsername.Text, form.txtPassword.Text, form.txtServerURL.Text, form.txtArchiveFolder.Text, form.lblProtocol.Text},
                    [Is].EqualTo({"7", "someone", "pw", "archive.example", archive, "http://"}))
        Assert.That(form.cboNamingConvention.SelectedValue, [Is].EqualTo(2))

        ' The folder is typed as the relative "sub", and the expected full path is the archive
        ' plus "sub", so the current directory is pointed at the archive. The Finally restores it
        ' so later tests are not affected.
        Dim previousDirectory = Environment.CurrentDirectory
        Environment.CurrentDirectory = archive
        Try
            form.txtUsername.Text = "another"
            form.txtArchiveFolder.Text = "sub"
            form.cboNamingConvention.SelectedValue = 1
            form.chkUseLocationInPath.Checked = True
            form.chkUseProxy.Checked = True
            form.txtProxyServer.Text = "proxy.example"
            ' Choosing Specify comes before the proxy user and password are filled in.
            form.optIdentificationSpecify.Checked = True
            form.txtProxyUsername.Text = "proxyuser"
            form.txtProxyPassword.Text = "proxypw"
            form.chkRetrieveAll.Checked = True
            ' Answering Yes to the question about the missing folder lets Apply create it and go
            ' on to store the values.
            Dim question = AnswerMessage(DialogResult.Yes)
            form.butApply.PerformClick()

            Assert.That(question(), [Does].Contain(Path.Combine(archive, "sub")), "offers to create the missing folder")
        Finally
            Environment.CurrentDirectory = previousDirectory
        End Try
        Assert.That(Directory.Exists(Path.Combine(archive, "sub")), [Is].True)
        ' A disabled Apply button means nothing is left pending after the store.
        Assert.That(form.butApply.Enabled, [Is].False)
        Assert.That(setting.ArchiveFolder, [Is].EqualTo(Path.Combine(archive, "sub")))
        ' The unedited password is still "pw" alongside the edited fields.
        Assert.That({setting.Username, setting.ProxyServer, setting.ProxyUsername, setting.ProxyPassword, setting.Password}, [Is].EqualTo({"another", "proxy.example", "proxyuser", "proxypw", "pw"}))
        Assert.That(setting.IdentificationMethod, [Is].EqualTo(ProxyIdentificationMethods.Specific))
        Assert.That(setting.NamingConvention, [Is].EqualTo(1))
        Assert.That(setting.UseProxy AndAlso setting.UseLocationInPath, [Is].True)
        ' Checking Retrieve all turns the saved LastID of 42 into 0.
        Assert.That(setting.LastID, [Is].EqualTo(0), "retrieve all")
    End Sub

    <Test>
    Public Sub TheSslAndProxyBoxesSwitchTheFieldsTheyGovern()
        ShowOptions(New ArchiveSetting())
        Assert.That(form.lblProtocol.Text, [Is].EqualTo("https://"))
        form.chkServerSSL.Checked = False
        Assert.That(form.lblProtocol.Text, [Is].EqualTo("http://"))

        ' Turning the proxy on selects None as the identification and enables the choices; picking
        ' Specify then enables the user box.
        form.chkUseProxy.Checked = True
        Assert.That(form.optIdentificationNone.Checked AndAlso form.optIdentificationDefault.Enabled, [Is].True)
        form.optIdentificationSpecify.Checked = True
        Assert.That(form.txtProxyUsername.Enabled, [Is].True)
        ' Turning the proxy off clears all three identification choices and disables them together
        ' with the proxy fields.
        form.chkUseProxy.Checked = False
        Assert.That({form.optIdentificationNone.Checked, form.optIdentificationDefault.Checked, form.optIdentificationSpecify.Checked}, [Has].All.False)
        Assert.That({form.optIdentificationNone.Enabled, form.txtProxyServer.Enabled, form.txtProxyUsername.Enabled}, [Has].All.False)
    End Sub

    <Test>
    Public Sub OkStoresTheServersHighestIDAsLastIDAndCloses()
        Dim serverFolder = NewFolder()
        ' With two files on the server its highest ID is 2, which OK must store as LastID.
        WriteFile(serverFolder, "a.ddd", Card(1, "DRV0000000001000"))
        WriteFile(serverFolder, "b.ddd", Card(2, "WSC0000000002000"))
        server = StartServer(serverFolder)
        Dim setting = NewAccount(server, NewFolder())
        ShowOptions(setting)
        ' The typed URL replaces the one from NewAccount and points the form at this server's
        ' HTTPS port.
        form.txtServerURL.Text = "localhost:" & server.HttpsPort

        form.butOK.PerformClick()

        ' The test waits for Apply to become disabled before it checks LastID and the dialog
        ' result.
        Assert.That(WaitFor(Function() Not form.butApply.Enabled), [Is].True)
        Assert.That(setting.LastID, [Is].EqualTo(2))
        Assert.That(form.DialogResult, [Is].EqualTo(DialogResult.OK), "OK closes once the lookup is done")
    End Sub

    <Test>
    Public Sub AnApplyThatCannotReachTheServerShowsTheErrorAndStaysPending()
        Dim setting As New ArchiveSetting With {.AccountID = Account, .Username = User, .Password = Password,
            .ServerURL = "localhost:" & FreePort(), .ArchiveFolder = NewFolder()}
        ShowOptions(setting)
        form.txtUsername.Text = "changed"
        Dim errorShown = AnswerMessage(DialogResult.OK)

        form.butOK.PerformClick()

        Assert.That(WaitFor(Function() errorShown() IsNot Nothing), [Is].True, "the error is shown")
        ' After the failure Apply stays enabled and the dialog stays open, so the edit is not
        ' lost.
        Assert.That(form.butApply.Enabled, [Is].True)
        Assert.That(form.DialogResult, [Is].EqualTo(DialogResult.None), "OK does not close the dialog")
    End Sub

    <Test>
    Public Sub TestConnectionAsksForALoginThenReportsTheServersAnswer()
        server = StartServer(NewFolder())
        ShowOptions(New ArchiveSetting())
        ' With no login entered, Test connection shows a message and switches to the Login tab.
        form.TabControl.SelectedTab = form.tabdigiCentral
        Dim message = AnswerMessage(DialogResult.OK)
        form.butTestServer.PerformClick()
        Assert.That(message(), [Is].EqualTo(digiCentralArchiveSync.My.Resources.LoginRequiredForTest))
        Assert.That(form.TabControl.SelectedTab, [Is].SameAs(form.tabLogin))

        form.txtServerURL.Text = "localhost:" & server.HttpsPort
        form.txtAccountID.Text = Account
        form.txtUsername.Text = User
        ' A wrong password is reported as LoginFailed.
        form.txtPassword.Text = "wrong"
        form.TabControl.SelectedTab = form.tabdigiCentral
        ' A new reader for each click, so the text of an earlier box is never taken for this one.
        message = AnswerMessage(DialogResult.OK)
        form.butTestServer.PerformClick()
        Assert.That(WaitFor(Function() message() IsNot Nothing), [Is].True)
        Assert.That(message(), [Is].EqualTo(digiCentralArchiveSync.My.Resources.LoginFailed))

        ' Only the password changes between the two tries, so the success follows from it alone.
        form.txtPassword.Text = Password
        message = AnswerMessage(DialogResult.OK)
        form.butTestServer.PerformClick()
        Assert.That(WaitFor(Function() message() IsNot Nothing), [Is].True)
        Assert.That(message(), [Is].EqualTo(digiCentralArchiveSync.My.Resources.TestSuccessful))
    End Sub

End Class
