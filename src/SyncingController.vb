''' <summary>
''' Starts one Syncing loop for each configured archive setting and ties them to the tray icon. A
''' click reveals each loop's popup. Whenever any loop's error changes, the icon switches to the
''' error image if at least one loop holds an error, and back to the normal image otherwise.
''' StartMonitor must run before CheckNow and ErrorMessage, since they iterate the list it creates.
''' </summary>
Public Class SyncingController
    Private Shared Syncings As System.Collections.Generic.List(Of Syncing)
    Private Shared WithEvents SyncNotifyIcon As NotifyIcon

    ''' <summary>
    ''' Returns the first error in configuration order, or Nothing when every loop is clear.
    ''' </summary>
    Public Shared Function ErrorMessage() As Exception
        For Each Sync As Syncing In Syncings
            If Not Sync.ErrorMessage Is Nothing Then
                Return Sync.ErrorMessage
            End If
        Next
        Return Nothing
    End Function

    Public Shared Sub StartMonitor(ByVal notifyIcon As NotifyIcon)
        SyncNotifyIcon = notifyIcon
        AddHandler SyncNotifyIcon.MouseClick, AddressOf SyncNotifyIcon_MouseClick

        Syncings = New System.Collections.Generic.List(Of Syncing)()
        For Each ArchiveSetting As ArchiveSetting In My.ApplicationSettings.ArchiveSettings
            Dim Sync As New Syncing(ArchiveSetting)
            AddHandler Sync.ErrorMessageChanged, AddressOf Syncing_ErrorMessageChanged
            Syncings.Add(Sync)
        Next
    End Sub

    Public Shared Sub StopMonitor()
        If Not Syncings Is Nothing Then
            For Each Sync As Syncing In Syncings
                ' Each Cancel waits for its loop to stop, so the loops shut down one after
                ' another.
                Sync.Cancel()
                RemoveHandler Sync.ErrorMessageChanged, AddressOf Syncing_ErrorMessageChanged
            Next
            RemoveHandler SyncNotifyIcon.MouseClick, AddressOf SyncNotifyIcon_MouseClick
        End If
    End Sub

    Public Shared Sub CheckNow()
        For Each Syncing As Syncing In Syncings
            Syncing.CheckNow()
        Next
    End Sub

    Private Shared Sub SyncNotifyIcon_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        For Each Syncing As Syncing In Syncings
            Syncing.Reveal()
        Next
    End Sub

    Private Shared Sub Syncing_ErrorMessageChanged(ByVal sender As Object, ByVal e As EventArgs)
        For Each Syncing As Syncing In Syncings
            If Not Syncing.ErrorMessage Is Nothing Then
                SyncNotifyIcon.Icon = My.Resources.RetrieveError
                Exit Sub
            End If
        Next
        SyncNotifyIcon.Icon = My.Resources.Retrieve
    End Sub

End Class
