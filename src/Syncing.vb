' Runs one archive account's download loop on a background worker that starts as soon as the
' object is built. Once the scheduled attempt time has passed, each pass asks the web service for
' the next file after the last stored ID, writes it into the archive folder, records the new ID
' and shows progress in a popup. When no file comes back or an error occurs, the wait grows by
' half each time, up to five minutes. ErrorMessage raises an event whenever it is set, and Cancel,
' Reveal and CheckNow let the UI thread stop, surface or hurry the loop.
Imports Valnenix.System
Imports Valnenix.Files
Imports System.IO

Public Class Syncing

    Private WithEvents SyncBackgroundWorker As System.ComponentModel.BackgroundWorker
    Private ArchiveSetting As ArchiveSetting
    Private _syncing As Boolean
    Private notifier As PopupNotifier = Nothing
    ''' <summary>
    ''' Cap for the retry wait in seconds: starting from 1 and multiplying by 1.5, the 15th empty or
    ''' failed attempt in a row would give about 438 and is held at 300.
    ''' </summary>
    Private _maxPause As Double = 300
    Private _pause As Double = 1
    Public Event ErrorMessageChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public NextAttempt As Date
    Private _errorMessage As Exception
    Public Property ErrorMessage() As Exception
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As Exception)
            _errorMessage = value
            RaiseEvent ErrorMessageChanged(Me, New EventArgs())
        End Set
    End Property
    Private Property Pause As Double
        Get
            Return _pause
        End Get
        Set(value As Double)
            _pause = Math.Min(value, _maxPause)
        End Set
    End Property

    Public Sub New(ByVal archiveSetting As ArchiveSetting)
        Me.ArchiveSetting = archiveSetting
        Me.SyncBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.SyncBackgroundWorker.WorkerSupportsCancellation = True
        ' The loop starts at once, and NextAttempt begins at Date.MinValue, so the worker's first
        ' pass already makes an attempt.
        Me.SyncBackgroundWorker.RunWorkerAsync()
    End Sub

    Public Sub Cancel()
        Me.SyncBackgroundWorker.CancelAsync()
        ' Blocks the caller until the worker ends while still pumping its messages. The worker
        ' checks for the request only at the top of its loop, so an attempt already under way
        ' finishes first.
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Loop While Me.SyncBackgroundWorker.IsBusy
    End Sub

    Public Sub Reveal()
        ' Only meaningful during a batch, when a popup exists; after a batch ends the popup is
        ' closed.
        If Me._syncing AndAlso My.ApplicationSettings.ShowNotifications Then
            Me.notifier.Reveal()
        End If
    End Sub

    Public Sub CheckNow()
        ' Does not reset the back-off; it only makes the worker's next pass, at most about 100 ms
        ' later, attempt at once.
        NextAttempt = Date.MinValue
    End Sub

    ''' <summary>
    ''' Waits for a web call without blocking this thread's messages: the popup lives on the worker
    ''' thread, and its fade timer sets properties here with a blocking Invoke.
    ''' </summary>
    Private Shared Function WaitPumping(Of T)(task As Task(Of T)) As T
        Do Until task.IsCompleted
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Loop
        ' GetResult rethrows the task's own exception rather than a wrapping aggregate, so the
        ' Catch in the loop records the real error.
        Return task.GetAwaiter().GetResult()
    End Function

    Private Sub SyncBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles SyncBackgroundWorker.DoWork
        Threading.Thread.CurrentThread.CurrentUICulture = My.Settings.Language
        Do
            If Me.SyncBackgroundWorker.CancellationPending Then
                Me._syncing = False
                e.Cancel = True
                Exit Do
            Else
                If Now() > NextAttempt Then
                    Try
                        ' Clearing the error here raises ErrorMessageChanged on every attempt, so
                        ' listeners can drop an error indicator once a retry starts.
                        ErrorMessage = Nothing
                        Dim WebService = WaitPumping(Task.Run(Function() New WebService(ArchiveSetting)))
                        ' A service that found no usable connection is treated as a failed login
                        ' and goes through the back-off below.
                        If WebService.UsingConnectionType = WebService.ConnectionType.None Then
                            Throw New ApplicationException(My.Resources.LoginFailed)
                        End If
                        Dim Data = WaitPumping(Task.Run(Function() WebService.GetArchiveFileAsync(ArchiveSetting.AccountID, ArchiveSetting.Username, ArchiveSetting.Password, ArchiveSetting.LastID)))
                        ' Nothing means the account has no file newer than LastID.
                        If Data IsNot Nothing Then
                            Dim Payload As New Valnenix.System.ByteArray(Data)
                            ' Payload layout as read here: bytes 0 to 3 hold the archive ID, bytes
                            ' 4 to 7 the record time, and everything from byte 8 on is the file
                            ' content written to disk.
                            Dim ArchiveID As Integer = Payload.ToInt32(0)
                            Dim TimeReal As Date = Payload.ToTimeReal(4)
                            Dim Content() As Byte = Payload.Subbyte(8, Payload.Length - 8)
                            Dim File As New Valnenix.Files.TachographFile(Content)
                            Dim FileName As String = Nothing
                            ' Only the four recognised file kinds get a name. Any other kind
                            ' throws before anything is written and leaves LastID unchanged, so
                            ' the same file is requested again after the back-off.
                            Select Case File.Type
                                Case Types.CardDriverActivity, Types.CardTachographData, Types.CardWorkshop, Types.VehicleUnitRecord
                                    FileName = File.GetFileName(TimeReal, ArchiveSetting.NamingConvention)
                                    FileName = ObveRix.Utilities.PathHelper.RemoveInvalidFileNameChars(FileName, "_"c)
                                Case Else
                                    Throw New ApplicationException(My.Resources.ArchiveFileUnknown)
                            End Select
                            Dim ArchiveFolder As String = ArchiveSetting.ArchiveFolder
                            If ArchiveSetting.UseLocationInPath Then
                                Dim Info As digiCentral.WebSite.FileInfo = WaitPumping(Task.Run(Function() WebService.GetArchiveFileInfo(ArchiveSetting.AccountID, ArchiveSetting.Username, ArchiveSetting.Password, ArchiveID)))
                                If Not String.IsNullOrEmpty(Info.LocationName) Then
                                    Dim LocationName As String = ObveRix.Utilities.PathHelper.RemoveInvalidFileNameChars(Info.LocationName, "_"c)
                                    ' A name made only of spaces and dots cannot serve as a folder
                                    ' name, so it is replaced by underscores of the same length;
                                    ' for example "..." becomes "___".
                                    If LocationName.Trim().Trim("."c).Length = 0 Then
                                        LocationName = New String("_"c, LocationName.Length)
                                    End If
                                    ArchiveFolder = Path.Combine(ArchiveFolder, LocationName)
                                    If Not Directory.Exists(ArchiveFolder) Then
                                        Directory.CreateDirectory(ArchiveFolder)
                                    End If
                                End If
                            End If
                            Using Stream As New FileStream(Path.Combine(ArchiveFolder, FileName), FileMode.Create, FileAccess.Write, FileShare.None)
                                Dim BinaryWriter As New BinaryWriter(Stream)
                                BinaryWriter.Write(Content)
                                BinaryWriter.Close()
                            End Using

                            ' The first file of a batch creates the popup and marks the batch as
                            ' running; later files only update its text.
                            If Not Me._syncing Then
                                notifier = New PopupNotifier()
                                notifier.ShowProgressBar = False
                                notifier.Title = My.Application.Info.Title
                                If My.ApplicationSettings.ShowNotifications Then notifier.Show(My.Forms.SplashScreen)
                                Me._syncing = True
                            End If
                            Select Case File.Type
                                Case Types.CardDriverActivity
                                    notifier.CurrentAction = My.Resources.ArchiveDriverCard
                                Case Types.VehicleUnitRecord
                                    notifier.CurrentAction = My.Resources.ArchiveVehicleUnit
                                Case Types.CardWorkshop
                                    notifier.CurrentAction = My.Resources.ArchiveWorkshopCard
                                Case Types.CardTachographData
                                    notifier.CurrentAction = My.Resources.ArchiveDriverKey
                                Case Else
                                    notifier.CurrentAction = My.Resources.ArchiveFile
                            End Select
                            notifier.CurrentStage = FileName
                            Application.DoEvents()
                            ' The ID is saved only after the file is on disk, so a failure earlier
                            ' in this pass fetches the same file again.
                            ArchiveSetting.LastID = ArchiveID
                            My.MyApplicationSettings.SaveSettings()
                            ' Resetting the wait means that, while files keep coming, each next
                            ' file is requested about a second later.
                            Me.Pause = 1
                            Me.NextAttempt = Now.AddSeconds(Me.Pause)
                        Else
                            ' End of a batch: the popup shows a completion message for about a
                            ' second and is then closed.
                            If Me._syncing Then
                                Me._syncing = False
                                notifier.CurrentAction = ""
                                notifier.CurrentStage = My.Resources.ArchiveCompleted
                                If My.ApplicationSettings.ShowNotifications Then
                                    notifier.Show()
                                End If
                                Application.DoEvents()
                                Threading.Thread.Sleep(1000)
                                notifier.Close()
                            End If
                            Me.Pause = Me.Pause * 1.5
                            Me.NextAttempt = Now.AddSeconds(Me.Pause)
                        End If
                    Catch ex As Exception
                        Me.ErrorMessage = ex
                        Me.Pause = Me.Pause * 1.5
                        Me.NextAttempt = Now.AddSeconds(Me.Pause)
                    End Try
                End If
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            End If
        Loop
        If Me.notifier IsNot Nothing Then
            Me.notifier.Close()
        End If
    End Sub

End Class
