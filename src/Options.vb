' A WinForms dialog that edits the archive sync settings held in one shared ArchiveSetting object,
' covering login, naming convention, archive folder, server address and proxy. OnLoad copies that
' object into the controls while _codeUpdating is raised, so Setting_Changed does not enable
' Apply. Apply checks and creates the folder, writes every field back, and fetches LastID from the
' server. OK runs Apply and closes the dialog, and Test Server checks a connection using a
' separate settings object built from the form.
Imports digiCentralArchiveSync.ObveRix.Utilities

Public NotInheritable Class Options

#Region " Properties "

    ''' <summary>
    ''' Raised only while OnLoad fills the controls, so the change events they fire do not count as
    ''' user edits in Setting_Changed.
    ''' </summary>
    Private _codeUpdating As Boolean = False

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Applies the application icon and the standard font to every control after the designer has
    ''' built them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Initialise the form 
        Me.Icon = My.Resources.App
        FontHelper.UseStandardFont(Me.Controls)

    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Shared by every instance of the form, so it must be assigned before the dialog loads; OnLoad
    ''' reads it and Apply writes back into the same object.
    ''' </summary>
    Private Shared _ArchiveSetting As ArchiveSetting

    Public Shared Property ArchiveSetting() As ArchiveSetting
        Get

            Return _ArchiveSetting

        End Get
        Set(ByVal value As ArchiveSetting)

            _ArchiveSetting = value

        End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Populate the form
        _codeUpdating = True
        ' If ArchiveSetting is Nothing, the first read throws, the error is shown, and the form
        ' opens with whatever the controls already held.
        Try
            txtAccountID.Text = ArchiveSetting.AccountID
            txtUsername.Text = ArchiveSetting.Username
            txtPassword.Text = ArchiveSetting.Password

            ' Called before the folder and server fields are filled; it rebinds the combo, and the
            ' SelectedValueChanged that binding raises is ignored while _codeUpdating is set.
            LoadNamingConventions(ArchiveSetting.NamingConvention)

            txtArchiveFolder.Text = ArchiveSetting.ArchiveFolder
            chkUseLocationInPath.Checked = ArchiveSetting.UseLocationInPath

            txtServerURL.Text = ArchiveSetting.ServerURL
            chkServerSSL.Checked = ArchiveSetting.ServerSSL

            ' Setting Checked raises CheckedChanged only when the value actually changes, so the
            ' handler is called directly to make the protocol label match the loaded value.
            Me.Invoke(New EventHandler(AddressOf chkServerSSL_CheckedChanged))


            ' This raises chkUseProxy_CheckedChanged, which resets the radio buttons, so the saved
            ' identification method is applied on the following lines.
            chkUseProxy.Checked = ArchiveSetting.UseProxy

            txtProxyServer.Text = ArchiveSetting.ProxyServer
            spnProxyPortNumber.Value = ArchiveSetting.ProxyPortNumber

            optIdentificationNone.Checked = ArchiveSetting.IdentificationMethod = ProxyIdentificationMethods.None
            optIdentificationDefault.Checked = ArchiveSetting.IdentificationMethod = ProxyIdentificationMethods.Default
            optIdentificationSpecify.Checked = ArchiveSetting.IdentificationMethod = ProxyIdentificationMethods.Specific

            ' Filled after the radio buttons because unchecking Specify clears these three boxes;
            ' filling them first would wipe the loaded values.
            txtProxyDomain.Text = ArchiveSetting.ProxyDomain
            txtProxyUsername.Text = ArchiveSetting.ProxyUsername
            txtProxyPassword.Text = ArchiveSetting.ProxyPassword

            ' Apply starts out enabled or disabled according to IsDefaults, and any later user
            ' edit enables it.
            butApply.Enabled = My.MyApplicationSettings.IsDefaults

        Catch ex As Exception
            ExceptionHelper.ShowException(ex)

        Finally
            _codeUpdating = False
        End Try

    End Sub

#Region " Options Tab "

    ''' <summary>
    ''' Opens the folder browser at the current text and, on OK, puts the chosen path back and
    ''' focuses the box.
    ''' </summary>
    Private Sub butBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butBrowse.Click

        FolderBrowserDialog.SelectedPath = txtArchiveFolder.Text

        If FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Me.txtArchiveFolder.Text = FolderBrowserDialog.SelectedPath
            Me.txtArchiveFolder.SelectAll()
            Me.ActiveControl = txtArchiveFolder

        End If

    End Sub

#End Region

#End Region

#Region " Form Controls "

    ''' <summary>
    ''' Invoke returns as soon as Apply reaches its first Await, or immediately if Apply found
    ''' nothing to do.
    ''' </summary>
    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' The dialog closes if Apply is disabled at this point. An Apply still waiting for the
        ' server's highest ID closes it itself once it succeeds; a failed one leaves it open.
        Me.Invoke(New System.EventHandler(AddressOf butApply_Click))

        If Not butApply.Enabled Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Shows the scheme prefix for the server URL, which is typed without it.
    ''' </summary>
    Private Sub chkServerSSL_CheckedChanged(sender As Object, e As EventArgs) Handles chkServerSSL.CheckedChanged

        If chkServerSSL.Checked Then
            lblProtocol.Text = "https://"
        Else
            lblProtocol.Text = "http://"
        End If

    End Sub

    ''' <summary>
    ''' Checking the proxy box enables the proxy controls and selects None; unchecking it disables
    ''' them and clears all three options.
    ''' </summary>
    Private Sub chkUseProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseProxy.CheckedChanged
        lblProxyServer.Enabled = chkUseProxy.Checked
        lblProxyPortNumber.Enabled = chkUseProxy.Checked
        txtProxyServer.Enabled = chkUseProxy.Checked
        spnProxyPortNumber.Enabled = chkUseProxy.Checked
        optIdentificationNone.Enabled = chkUseProxy.Checked
        optIdentificationDefault.Enabled = chkUseProxy.Checked
        optIdentificationSpecify.Enabled = chkUseProxy.Checked

        ' Default selected option to none
        optIdentificationNone.Checked = chkUseProxy.Checked

        ' Clear all options when unchecked
        If Not chkUseProxy.Checked Then
            ' Clearing Specify raises its CheckedChanged handler, which empties the proxy domain,
            ' username and password.
            optIdentificationNone.Checked = False
            optIdentificationDefault.Checked = False
            optIdentificationSpecify.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' The credential fields are usable only with the Specify method, and leaving it discards what
    ''' was typed.
    ''' </summary>
    Private Sub optIdentificationSpecify_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optIdentificationSpecify.CheckedChanged
        lblProxyDomain.Enabled = optIdentificationSpecify.Checked
        lblProxyUsername.Enabled = optIdentificationSpecify.Checked
        lblProxyPassword.Enabled = optIdentificationSpecify.Checked
        txtProxyDomain.Enabled = optIdentificationSpecify.Checked
        txtProxyUsername.Enabled = optIdentificationSpecify.Checked
        txtProxyPassword.Enabled = optIdentificationSpecify.Checked

        ' Clear the fields if disabled
        If Not optIdentificationSpecify.Checked Then
            txtProxyDomain.Text = ""
            txtProxyUsername.Text = ""
            txtProxyPassword.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Any edit to a listed control enables Apply, except during OnLoad.
    ''' </summary>
    Private Sub Setting_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArchiveFolder.TextChanged, _
        txtAccountID.TextChanged, txtUsername.TextChanged, txtPassword.TextChanged, txtServerURL.TextChanged, _
        chkServerSSL.CheckedChanged, chkUseProxy.CheckedChanged, txtProxyDomain.TextChanged, txtProxyServer.TextChanged, _
        txtProxyUsername.TextChanged, txtProxyPassword.TextChanged, spnProxyPortNumber.ValueChanged, _
        optIdentificationNone.CheckedChanged, optIdentificationDefault.CheckedChanged, optIdentificationSpecify.CheckedChanged, _
        cboNamingConvention.SelectedValueChanged, chkUseLocationInPath.CheckedChanged, chkRetrieveAll.CheckedChanged

        If Not _codeUpdating Then
            butApply.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Rows 4 and 8 of the archive table get a horizontal divider at mid-height, with integer
    ''' division; for a cell from top 100 to bottom 120, the line is drawn at y = 100 + 20 \ 2 =
    ''' 110.
    ''' </summary>
    Private Sub TableLayoutPanel_CellPaint(sender As Object, e As TableLayoutCellPaintEventArgs) Handles tpnlArchive.CellPaint

        If e.Row = 4 OrElse e.Row = 8 Then

            'draw a solid line
            Dim r As Rectangle = e.CellBounds, startOffset As Integer, endOffset As Integer

            If e.Column = 0 Then
                startOffset = 3
            Else
                endOffset = -6
            End If

            e.Graphics.DrawLine(SystemPens.ControlDark, r.Left + startOffset, r.Top + (r.Bottom - r.Top) \ 2, r.Right + endOffset, r.Top + (r.Bottom - r.Top) \ 2)

        End If

    End Sub

    ''' <summary>
    ''' Default takes priority over Specify, and with no option checked, as when the proxy is off,
    ''' the result is None.
    ''' </summary>
    Private Function GetSelectedIdentificationMethod() As ProxyIdentificationMethods

        If optIdentificationDefault.Checked Then
            Return ProxyIdentificationMethods.Default
        ElseIf optIdentificationSpecify.Checked Then
            Return ProxyIdentificationMethods.Specific
        Else
            Return ProxyIdentificationMethods.None
        End If

    End Function

#End Region

#Region " Methods "

    ''' <summary>
    ''' Binds the combo to a new NamingConventions list, showing Description and keyed by Index;
    ''' SelectedValue is set last so the stored index is matched against the bound values.
    ''' </summary>
    Private Sub LoadNamingConventions(ByVal value As Integer)

        cboNamingConvention.DataSource = New NamingConventions
        cboNamingConvention.DisplayMember = "Description"
        cboNamingConvention.ValueMember = "Index"
        cboNamingConvention.SelectedValue = value

    End Sub

#End Region

    ''' <summary>
    ''' Does nothing when Apply is disabled, so OK with no pending changes just closes the dialog.
    ''' </summary>
    Private Async Sub butApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butApply.Click
        If butApply.Enabled Then

            ' The Hourglass stays in scope across the Await below and is disposed when Apply
            ' finishes or exits early.
            Using hourglass As New Hourglass

                Dim directoryInfo As IO.DirectoryInfo

                ' DirectoryInfo turns the typed text into an absolute path; an invalid path
                ' throws, is shown, and returns focus to the folder box.
                Try
                    ' Refresh the folder to it's full path
                    directoryInfo = New IO.DirectoryInfo(Me.txtArchiveFolder.Text)
                    Me.txtArchiveFolder.Text = directoryInfo.FullName
                Catch ex As Exception
                    ExceptionHelper.ShowException(ex)
                    Me.ActiveControl = txtArchiveFolder
                    Exit Sub
                End Try

                ' Check for archive folder existing
                If Not IO.Directory.Exists(directoryInfo.FullName) Then
                    ' If the user declines to create a missing folder, or creation fails, nothing
                    ' is saved and Apply stays enabled.
                    Dim message As String = String.Format(My.Resources.ArchiveFolderCreateDirectory, directoryInfo.FullName)
                    If MessageBox.Show(Me, message, My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Me.ActiveControl = txtArchiveFolder
                        Exit Sub
                    Else
                        Try
                            ' Create the archive folder
                            IO.Directory.CreateDirectory(directoryInfo.FullName)
                        Catch ex As Exception
                            ExceptionHelper.ShowException(ex)
                            Me.ActiveControl = txtArchiveFolder
                            Exit Sub
                        End Try
                    End If

                End If

                ' Every field is written to the shared object before LastID is fetched, so a
                ' failed fetch below leaves these values saved while Apply stays enabled.
                Options.ArchiveSetting.AccountID = Me.txtAccountID.Text
                Options.ArchiveSetting.Username = Me.txtUsername.Text
                Options.ArchiveSetting.Password = Me.txtPassword.Text
                ' SelectedValue holds the bound Index, which is converted back to the stored
                ' integer.
                Options.ArchiveSetting.NamingConvention = CInt(cboNamingConvention.SelectedValue)
                Options.ArchiveSetting.ArchiveFolder = directoryInfo.FullName
                Options.ArchiveSetting.UseLocationInPath = Me.chkUseLocationInPath.Checked
                Options.ArchiveSetting.ServerURL = Me.txtServerURL.Text
                Options.ArchiveSetting.ServerSSL = Me.chkServerSSL.Checked
                Options.ArchiveSetting.UseProxy = Me.chkUseProxy.Checked
                Options.ArchiveSetting.ProxyServer = Me.txtProxyServer.Text
                Options.ArchiveSetting.ProxyPortNumber = Convert.ToInt32(spnProxyPortNumber.Value)
                Options.ArchiveSetting.IdentificationMethod = GetSelectedIdentificationMethod()
                Options.ArchiveSetting.ProxyDomain = Me.txtProxyDomain.Text
                Options.ArchiveSetting.ProxyUsername = Me.txtProxyUsername.Text
                Options.ArchiveSetting.ProxyPassword = Me.txtProxyPassword.Text

                ' Set the last id
                ' 1. Check to see if we should get all.
                ' 2. If tick then set the last id to 0.
                ' 3. Else get the last id from Archive
                '
                Try
                    ' Retrieve All resets LastID to 0; otherwise the server's highest ID is
                    ' fetched using the credentials just saved.
                    If Me.chkRetrieveAll.Checked Then
                        Options.ArchiveSetting.LastID = 0
                    Else
                        Dim webService As New WebService(Options.ArchiveSetting)

                        Options.ArchiveSetting.LastID = Await webService.GetArchiveMaxID(Options.ArchiveSetting.AccountID, Options.ArchiveSetting.Username, Options.ArchiveSetting.Password)
                    End If

                Catch ex As Exception
                    ExceptionHelper.ShowException(ex)
                    Exit Sub
                End Try

                ' Reached only when every step succeeded. OK invokes Apply with the form as sender.
                Me.butApply.Enabled = False
                If sender Is Me Then DialogResult = Windows.Forms.DialogResult.OK
            End Using

        End If
    End Sub

    ' Test the configuration entered
    Private Async Sub butTestServer_Click(ByVal sender As System.Object, e As EventArgs) Handles butTestServer.Click


        ' Only the account ID and username are required; an empty password is still sent to the
        ' test.
        If String.IsNullOrEmpty(Me.txtAccountID.Text) OrElse String.IsNullOrEmpty(Me.txtUsername.Text) Then
            MessageBox.Show(Me, My.Resources.LoginRequiredForTest, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.TabControl.SelectedTab = tabLogin
            Exit Sub
        End If

        ' Pending messages are processed, then the form is disabled so it cannot be used or
        ' clicked again until the test finishes.
        Application.DoEvents()
        Me.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        Try
            ' A separate settings object is built from the form's current values, leaving the
            ' shared ArchiveSetting unchanged until Apply; the folder and naming fields play no
            ' part in the test.
            Dim archiveSetting As New ArchiveSetting
            archiveSetting.AccountID = Me.txtAccountID.Text
            archiveSetting.Username = Me.txtUsername.Text
            archiveSetting.Password = Me.txtPassword.Text

            archiveSetting.ServerURL = Me.txtServerURL.Text
            archiveSetting.ServerSSL = Me.chkServerSSL.Checked
            archiveSetting.UseProxy = Me.chkUseProxy.Checked
            archiveSetting.ProxyServer = Me.txtProxyServer.Text
            archiveSetting.ProxyPortNumber = Convert.ToInt32(spnProxyPortNumber.Value)
            archiveSetting.IdentificationMethod = GetSelectedIdentificationMethod()
            archiveSetting.ProxyDomain = Me.txtProxyDomain.Text
            archiveSetting.ProxyUsername = Me.txtProxyUsername.Text
            archiveSetting.ProxyPassword = Me.txtProxyPassword.Text

            Dim webService As New WebService(archiveSetting)

            Select Case Await webService.TestConnection(Me.txtAccountID.Text, Me.txtUsername.Text, Me.txtPassword.Text)
                Case WebService.ConnectionType.None
                    MessageBox.Show(Me, My.Resources.LoginFailed, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Every result other than None is reported as a successful test.
                Case Else
                    MessageBox.Show(Me, My.Resources.TestSuccessful, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Select
        Catch ex As Exception
            ExceptionHelper.ShowException(ex)

        Finally
            ' Runs on success, on a failed login and on an exception, so the form is always
            ' re-enabled.
            Me.Enabled = True
            Cursor.Current = Cursors.Default
        End Try

    End Sub

End Class
