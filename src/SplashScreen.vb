Imports System.ComponentModel
Imports digiCentralArchiveSync.My
Imports digiCentralArchiveSync.ObveRix.Utilities

Public Class SplashScreen
    ''' <summary>
    ''' Seeded from the stored setting and then kept in memory. Only the Remind choice writes a date
    ''' back to settings, so the one-day pushes made after each check last only until the
    ''' application restarts.
    ''' </summary>
    Dim nextCheckForUpdates As Date = ApplicationSettings.NextCheckForUpdates

#Region "Code"

    ''' <summary>
    ''' The upgrade box is shown inside the Tick handler, and the message loop keeps running while
    ''' it is open, so Tick can fire again. This flag makes those nested ticks return at once.
    ''' </summary>
    Dim isInEvent As Boolean = False
    ''' <summary>
    ''' Set only by the Upgrades menu item, so errors are shown for a check the user asked for. It
    ''' is cleared after every tick, so errors from scheduled checks stay silent.
    ''' </summary>
    Dim showUpdatesException As Boolean = False

#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Form methods"

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        Icon = My.Resources.App

        ' The title font is cloned before UseStandardFont is applied to all controls and then put
        ' back, so the title keeps its own font.
        Dim titleFont As Font = CType(ApplicationTitle.Font.Clone(), Font)
        FontHelper.UseStandardFont(Controls)
        ApplicationTitle.Font = titleFont

        SysTrayIcon.Icon = My.Resources.Retrieve
        SysTrayIcon.Text = My.Application.Info.Title
        SysTrayIcon.Visible = True

        AboutToolStripMenuItem.Text = String.Format(AboutToolStripMenuItem.Text, My.Application.Info.Title)
        ApplicationTitle.Text = My.Application.Info.Title
        ' The designer text of Version is a format string whose placeholders {0} to {3} take
        ' major, minor, build and revision.
        Version.Text = String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        Copyright.Text = My.Application.Info.Copyright

        ' The single-argument constructor makes the timer its own state object, and that is what
        ' the callback disposes. Change with an Infinite period makes it fire once, after 5000 ms.
        Dim start As New Threading.Timer(New Threading.TimerCallback(AddressOf Start_Callback))
        start.Change(5000, Threading.Timeout.Infinite)
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        SyncingController.StopMonitor()
        SysTrayIcon.Visible = False

        MyBase.OnFormClosing(e)
    End Sub

#End Region

#Region "Startup"

    Private Sub Start_Callback(state As Object)
        ' The callback runs on a thread-pool thread, so it re-invokes itself on the UI thread with
        ' the same state before touching controls.
        If InvokeRequired Then
            Invoke(New Threading.TimerCallback(AddressOf Start_Callback), state)
        Else
            DirectCast(state, Threading.Timer).Dispose()
            ' The error icon stays until monitoring has started.
            SysTrayIcon.Icon = My.Resources.RetrieveError

            ' When settings are not defaults, the loop tries to start the monitor and leaves on
            ' success. Otherwise, or when StartMonitor fails, it asks for a new archive setting:
            ' OK adds it, saves and retries, while Cancel closes the form.
            Do
                If My.MyApplicationSettings.IsDefaults = False Then
                    Try
                        SyncingController.StartMonitor(SysTrayIcon)
                        Exit Do
                    Catch ex As Exception
                        ExceptionHelper.ShowException(ex)
                    End Try
                End If

                Options.ArchiveSetting = New ArchiveSetting

                If Options.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ApplicationSettings.ArchiveSettings.Add(Options.ArchiveSetting)
                    My.MyApplicationSettings.SaveSettings()
                Else
                    Me.Close()
                    Return
                End If
            Loop

            ' Reached only after StartMonitor succeeded, which is the only point where upgrade
            ' checks begin.
            SysTrayIcon.Icon = My.Resources.Retrieve
            timerSoftwareUpgrade.Enabled = True
            Me.Hide()
        End If
    End Sub

#End Region

#Region "System tray icon"

    Private Sub SysTrayIconContextMenuStrip_Opening(sender As Object, e As CancelEventArgs) Handles SysTrayIconContextMenuStrip.Opening
        ErrorToolStripMenuItem.Visible = SyncingController.ErrorMessage IsNot Nothing
        ' The separator is shown even when the error item is hidden.
        ErrorToolStripSeparator.Visible = True
    End Sub

#End Region

#Region "Application upgrades"

    Private Sub timerSoftwareUpgrade_Tick(sender As Object, e As EventArgs) Handles timerSoftwareUpgrade.Tick
        If isInEvent Then
            Return
        End If

        isInEvent = True

        Try
            ' For example, after a check at 09:00, ticks do nothing until 09:00 the next day.
            If nextCheckForUpdates < Date.Now Then
                Dim service As New UpgradeService()

                If service.IsApplicationUpgradeAvailable(My.Application.Info.Title, CByte(My.Application.Info.Version.Major), CByte(My.Application.Info.Version.Minor)) Then
                    Dim upgradeAddress As String
                    Dim upgradeMajor, upgradeMinor As Byte

                    upgradeAddress = service.GetApplicationUpgrade(My.Application.Info.Title, CByte(My.Application.Info.Version.Major), CByte(My.Application.Info.Version.Minor), upgradeMajor, upgradeMinor)

                    Dim upgradeDescription As String = String.Format("{2} {0}.{1:00}", upgradeMajor, upgradeMinor, My.Application.Info.Title)

                    ' This skips only the exact version the user declined. The GoTo still pushes
                    ' the next check a day ahead.
                    If ApplicationSettings.DoNotAskVersion = New System.Version(upgradeMajor, upgradeMinor) Then
                        GoTo EndOfUpgradeCheck
                    End If

                    Dim upgradeBox As New ApplicationUpgradeBox(Me, String.Format(My.Resources.SoftwareUpgradeAvailable, upgradeDescription), My.Resources.SoftwareUpgradeTitle)

                    Select Case upgradeBox.Show()
                        Case ApplicationUpgradeBoxResult.Download
                            Try
                                ' Only absolute http or https addresses reach Process.Start.
                                ' Anything else is raised as a UriFormatException, caught and
                                ' shown.
                                If Not IsWebAddress(upgradeAddress) Then
                                    Throw New UriFormatException(upgradeAddress)
                                End If

                                System.Diagnostics.Process.Start(upgradeAddress)
                            Catch ex As Exception
                                ExceptionHelper.ShowException(ex)
                            End Try
                        Case ApplicationUpgradeBoxResult.Remind
                            ' This stores midnight tomorrow, while the in-memory time becomes now
                            ' plus one day. At 15:00 the stored date is 00:00 the next day and the
                            ' in-memory time is 15:00 the next day.
                            ApplicationSettings.NextCheckForUpdates = Date.Now.AddDays(1).Date
                            My.MyApplicationSettings.SaveSettings()
                            GoTo EndOfUpgradeCheck
                        Case ApplicationUpgradeBoxResult.DoNotAskAgain
                            ApplicationSettings.DoNotAskVersion = New System.Version(upgradeMajor, upgradeMinor)
                            My.MyApplicationSettings.SaveSettings()
                    End Select
                End If

EndOfUpgradeCheck:

                nextCheckForUpdates = Date.Now.AddDays(1)
            End If
        Catch ex As Exception
            ' A failed check also waits a day before retrying.
            nextCheckForUpdates = Date.Now.AddDays(1)

            If showUpdatesException Then
                ExceptionHelper.ShowExceptionInfo(ex)
            End If
        Finally
            showUpdatesException = False
            isInEvent = False
        End Try
    End Sub

    Private Shared Function IsWebAddress(address As String) As Boolean
        Dim result As Uri = Nothing

        If String.IsNullOrWhiteSpace(address) OrElse Not Uri.TryCreate(address, UriKind.Absolute, result) Then
            Return False
        End If

        Return result.Scheme = Uri.UriSchemeHttp OrElse result.Scheme = Uri.UriSchemeHttps
    End Function

#End Region

#Region "System tray menu"

    Private Sub ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _
        OptionsToolStripMenuItem.Click, UpgradesToolStripMenuItem.Click, AboutToolStripMenuItem.Click, ErrorToolStripMenuItem.Click, CheckNowToolStripMenuItem.Click, ExitToolStripMenuItem.Click
        Select Case True
            Case sender Is OptionsToolStripMenuItem
                ' If Profiles is already open, it is only activated, and the monitor is not
                ' restarted on this path.
                SyncingController.StopMonitor()

                If CollectionHelper.Exists(Application.OpenForms, "Profiles") Then
                    Profiles.Activate()
                Else
                    Profiles.ShowDialog()

                    SyncingController.StartMonitor(SysTrayIcon)
                End If

            Case sender Is UpgradesToolStripMenuItem
                ' Version 0.0 clears any declined version, so any upgrade found is offered.
                ' Setting the check time to now makes the next tick perform the check.
                ApplicationSettings.DoNotAskVersion = New System.Version(0, 0)
                My.MyApplicationSettings.SaveSettings()
                showUpdatesException = True
                nextCheckForUpdates = Date.Now
            Case sender Is AboutToolStripMenuItem
                If CollectionHelper.Exists(Application.OpenForms, "AboutBox") Then
                    AboutBox.Activate()
                Else
                    AboutBox.Show()
                End If
            Case sender Is ErrorToolStripMenuItem
                ExceptionHelper.ShowExceptionInfo(SyncingController.ErrorMessage)
            Case sender Is CheckNowToolStripMenuItem
                SyncingController.CheckNow()
            Case sender Is ExitToolStripMenuItem
                Close()
        End Select
    End Sub

#End Region

End Class
