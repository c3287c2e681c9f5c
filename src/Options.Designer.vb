<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label4 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim lblArchiveFolderLocation As System.Windows.Forms.Label
        Dim lblFilenameConvention As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Options))
        Me.lblProxyServer = New System.Windows.Forms.Label()
        Me.lblProxyPortNumber = New System.Windows.Forms.Label()
        Me.lblProxyUsername = New System.Windows.Forms.Label()
        Me.lblProxyPassword = New System.Windows.Forms.Label()
        Me.lblProxyDomain = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.butApply = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.tabdigiCentral = New System.Windows.Forms.TabPage()
        Me.tpnldigiCentral = New System.Windows.Forms.TableLayoutPanel()
        Me.optIdentificationDefault = New System.Windows.Forms.RadioButton()
        Me.optIdentificationSpecify = New System.Windows.Forms.RadioButton()
        Me.txtServerURL = New System.Windows.Forms.TextBox()
        Me.butTestServer = New System.Windows.Forms.Button()
        Me.chkUseProxy = New System.Windows.Forms.CheckBox()
        Me.txtProxyServer = New System.Windows.Forms.TextBox()
        Me.spnProxyPortNumber = New System.Windows.Forms.NumericUpDown()
        Me.txtProxyUsername = New System.Windows.Forms.TextBox()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.optIdentificationNone = New System.Windows.Forms.RadioButton()
        Me.txtProxyDomain = New System.Windows.Forms.TextBox()
        Me.chkServerSSL = New System.Windows.Forms.CheckBox()
        Me.lblProtocol = New System.Windows.Forms.Label()
        Me.tabArchive = New System.Windows.Forms.TabPage()
        Me.tpnlArchive = New System.Windows.Forms.TableLayoutPanel()
        Me.txtArchiveFolder = New System.Windows.Forms.TextBox()
        Me.butBrowse = New System.Windows.Forms.Button()
        Me.cboNamingConvention = New System.Windows.Forms.ComboBox()
        Me.chkRetrieveAll = New System.Windows.Forms.CheckBox()
        Me.chkUseLocationInPath = New System.Windows.Forms.CheckBox()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.tabLogin = New System.Windows.Forms.TabPage()
        Me.tpnlLogin = New System.Windows.Forms.TableLayoutPanel()
        Me.txtAccountID = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Label4 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        lblArchiveFolderLocation = New System.Windows.Forms.Label()
        lblFilenameConvention = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Me.tabdigiCentral.SuspendLayout()
        Me.tpnldigiCentral.SuspendLayout()
        CType(Me.spnProxyPortNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabArchive.SuspendLayout()
        Me.tpnlArchive.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tabLogin.SuspendLayout()
        Me.tpnlLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        resources.ApplyResources(Label4, "Label4")
        Me.tpnldigiCentral.SetColumnSpan(Label4, 3)
        Label4.Name = "Label4"
        '
        'Label1
        '
        Me.tpnlArchive.SetColumnSpan(Label1, 2)
        resources.ApplyResources(Label1, "Label1")
        Label1.Name = "Label1"
        Label1.UseMnemonic = False
        '
        'lblArchiveFolderLocation
        '
        resources.ApplyResources(lblArchiveFolderLocation, "lblArchiveFolderLocation")
        lblArchiveFolderLocation.Name = "lblArchiveFolderLocation"
        '
        'lblFilenameConvention
        '
        resources.ApplyResources(lblFilenameConvention, "lblFilenameConvention")
        lblFilenameConvention.Name = "lblFilenameConvention"
        '
        'Label2
        '
        resources.ApplyResources(Label2, "Label2")
        Me.tpnlLogin.SetColumnSpan(Label2, 2)
        Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Label3, "Label3")
        Label3.Name = "Label3"
        '
        'Label5
        '
        resources.ApplyResources(Label5, "Label5")
        Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Label6, "Label6")
        Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Label7, "Label7")
        Me.tpnlArchive.SetColumnSpan(Label7, 2)
        Label7.Name = "Label7"
        '
        'lblProxyServer
        '
        resources.ApplyResources(Me.lblProxyServer, "lblProxyServer")
        Me.tpnldigiCentral.SetColumnSpan(Me.lblProxyServer, 3)
        Me.lblProxyServer.Name = "lblProxyServer"
        '
        'lblProxyPortNumber
        '
        resources.ApplyResources(Me.lblProxyPortNumber, "lblProxyPortNumber")
        Me.tpnldigiCentral.SetColumnSpan(Me.lblProxyPortNumber, 3)
        Me.lblProxyPortNumber.Name = "lblProxyPortNumber"
        '
        'lblProxyUsername
        '
        resources.ApplyResources(Me.lblProxyUsername, "lblProxyUsername")
        Me.tpnldigiCentral.SetColumnSpan(Me.lblProxyUsername, 2)
        Me.lblProxyUsername.Name = "lblProxyUsername"
        '
        'lblProxyPassword
        '
        resources.ApplyResources(Me.lblProxyPassword, "lblProxyPassword")
        Me.tpnldigiCentral.SetColumnSpan(Me.lblProxyPassword, 2)
        Me.lblProxyPassword.Name = "lblProxyPassword"
        '
        'lblProxyDomain
        '
        resources.ApplyResources(Me.lblProxyDomain, "lblProxyDomain")
        Me.tpnldigiCentral.SetColumnSpan(Me.lblProxyDomain, 2)
        Me.lblProxyDomain.Name = "lblProxyDomain"
        '
        'FolderBrowserDialog
        '
        resources.ApplyResources(Me.FolderBrowserDialog, "FolderBrowserDialog")
        '
        'butApply
        '
        resources.ApplyResources(Me.butApply, "butApply")
        Me.butApply.Name = "butApply"
        Me.butApply.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.Name = "butOK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'tabdigiCentral
        '
        Me.tabdigiCentral.Controls.Add(Me.tpnldigiCentral)
        resources.ApplyResources(Me.tabdigiCentral, "tabdigiCentral")
        Me.tabdigiCentral.Name = "tabdigiCentral"
        Me.tabdigiCentral.UseVisualStyleBackColor = True
        '
        'tpnldigiCentral
        '
        resources.ApplyResources(Me.tpnldigiCentral, "tpnldigiCentral")
        Me.tpnldigiCentral.Controls.Add(Me.optIdentificationDefault, 1, 7)
        Me.tpnldigiCentral.Controls.Add(Me.optIdentificationSpecify, 1, 8)
        Me.tpnldigiCentral.Controls.Add(Label4, 0, 0)
        Me.tpnldigiCentral.Controls.Add(Me.txtServerURL, 4, 0)
        Me.tpnldigiCentral.Controls.Add(Me.butTestServer, 4, 12)
        Me.tpnldigiCentral.Controls.Add(Me.chkUseProxy, 0, 3)
        Me.tpnldigiCentral.Controls.Add(Me.lblProxyServer, 1, 4)
        Me.tpnldigiCentral.Controls.Add(Me.lblProxyPortNumber, 1, 5)
        Me.tpnldigiCentral.Controls.Add(Me.txtProxyServer, 4, 4)
        Me.tpnldigiCentral.Controls.Add(Me.spnProxyPortNumber, 4, 5)
        Me.tpnldigiCentral.Controls.Add(Me.lblProxyUsername, 2, 10)
        Me.tpnldigiCentral.Controls.Add(Me.txtProxyUsername, 4, 10)
        Me.tpnldigiCentral.Controls.Add(Me.lblProxyPassword, 2, 11)
        Me.tpnldigiCentral.Controls.Add(Me.txtProxyPassword, 4, 11)
        Me.tpnldigiCentral.Controls.Add(Me.optIdentificationNone, 1, 6)
        Me.tpnldigiCentral.Controls.Add(Me.lblProxyDomain, 2, 9)
        Me.tpnldigiCentral.Controls.Add(Me.txtProxyDomain, 4, 9)
        Me.tpnldigiCentral.Controls.Add(Me.chkServerSSL, 0, 1)
        Me.tpnldigiCentral.Controls.Add(Me.lblProtocol, 3, 0)
        Me.tpnldigiCentral.Name = "tpnldigiCentral"
        '
        'optIdentificationDefault
        '
        resources.ApplyResources(Me.optIdentificationDefault, "optIdentificationDefault")
        Me.tpnldigiCentral.SetColumnSpan(Me.optIdentificationDefault, 4)
        Me.optIdentificationDefault.Name = "optIdentificationDefault"
        Me.optIdentificationDefault.TabStop = True
        Me.optIdentificationDefault.UseVisualStyleBackColor = True
        '
        'optIdentificationSpecify
        '
        resources.ApplyResources(Me.optIdentificationSpecify, "optIdentificationSpecify")
        Me.tpnldigiCentral.SetColumnSpan(Me.optIdentificationSpecify, 4)
        Me.optIdentificationSpecify.Name = "optIdentificationSpecify"
        Me.optIdentificationSpecify.TabStop = True
        Me.optIdentificationSpecify.UseVisualStyleBackColor = True
        '
        'txtServerURL
        '
        resources.ApplyResources(Me.txtServerURL, "txtServerURL")
        Me.txtServerURL.Name = "txtServerURL"
        '
        'butTestServer
        '
        resources.ApplyResources(Me.butTestServer, "butTestServer")
        Me.butTestServer.Name = "butTestServer"
        Me.butTestServer.UseVisualStyleBackColor = True
        '
        'chkUseProxy
        '
        resources.ApplyResources(Me.chkUseProxy, "chkUseProxy")
        Me.tpnldigiCentral.SetColumnSpan(Me.chkUseProxy, 5)
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.UseVisualStyleBackColor = True
        '
        'txtProxyServer
        '
        resources.ApplyResources(Me.txtProxyServer, "txtProxyServer")
        Me.txtProxyServer.Name = "txtProxyServer"
        '
        'spnProxyPortNumber
        '
        resources.ApplyResources(Me.spnProxyPortNumber, "spnProxyPortNumber")
        Me.spnProxyPortNumber.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.spnProxyPortNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnProxyPortNumber.Name = "spnProxyPortNumber"
        Me.spnProxyPortNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtProxyUsername
        '
        resources.ApplyResources(Me.txtProxyUsername, "txtProxyUsername")
        Me.txtProxyUsername.Name = "txtProxyUsername"
        '
        'txtProxyPassword
        '
        resources.ApplyResources(Me.txtProxyPassword, "txtProxyPassword")
        Me.txtProxyPassword.Name = "txtProxyPassword"
        '
        'optIdentificationNone
        '
        resources.ApplyResources(Me.optIdentificationNone, "optIdentificationNone")
        Me.tpnldigiCentral.SetColumnSpan(Me.optIdentificationNone, 4)
        Me.optIdentificationNone.Name = "optIdentificationNone"
        Me.optIdentificationNone.TabStop = True
        Me.optIdentificationNone.UseVisualStyleBackColor = True
        '
        'txtProxyDomain
        '
        resources.ApplyResources(Me.txtProxyDomain, "txtProxyDomain")
        Me.txtProxyDomain.Name = "txtProxyDomain"
        '
        'chkServerSSL
        '
        resources.ApplyResources(Me.chkServerSSL, "chkServerSSL")
        Me.chkServerSSL.Checked = True
        Me.chkServerSSL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tpnldigiCentral.SetColumnSpan(Me.chkServerSSL, 5)
        Me.chkServerSSL.Name = "chkServerSSL"
        Me.chkServerSSL.UseVisualStyleBackColor = True
        '
        'lblProtocol
        '
        resources.ApplyResources(Me.lblProtocol, "lblProtocol")
        Me.lblProtocol.Name = "lblProtocol"
        '
        'tabArchive
        '
        Me.tabArchive.Controls.Add(Me.tpnlArchive)
        resources.ApplyResources(Me.tabArchive, "tabArchive")
        Me.tabArchive.Name = "tabArchive"
        Me.tabArchive.UseVisualStyleBackColor = True
        '
        'tpnlArchive
        '
        resources.ApplyResources(Me.tpnlArchive, "tpnlArchive")
        Me.tpnlArchive.Controls.Add(Label1, 0, 0)
        Me.tpnlArchive.Controls.Add(Me.txtArchiveFolder, 0, 6)
        Me.tpnlArchive.Controls.Add(lblArchiveFolderLocation, 0, 5)
        Me.tpnlArchive.Controls.Add(Me.butBrowse, 1, 6)
        Me.tpnlArchive.Controls.Add(Me.cboNamingConvention, 0, 3)
        Me.tpnlArchive.Controls.Add(lblFilenameConvention, 0, 2)
        Me.tpnlArchive.Controls.Add(Label7, 0, 9)
        Me.tpnlArchive.Controls.Add(Me.chkRetrieveAll, 0, 10)
        Me.tpnlArchive.Controls.Add(Me.chkUseLocationInPath, 0, 7)
        Me.tpnlArchive.Name = "tpnlArchive"
        '
        'txtArchiveFolder
        '
        resources.ApplyResources(Me.txtArchiveFolder, "txtArchiveFolder")
        Me.txtArchiveFolder.Name = "txtArchiveFolder"
        '
        'butBrowse
        '
        resources.ApplyResources(Me.butBrowse, "butBrowse")
        Me.butBrowse.Name = "butBrowse"
        Me.butBrowse.UseVisualStyleBackColor = True
        '
        'cboNamingConvention
        '
        Me.cboNamingConvention.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNamingConvention.FormattingEnabled = True
        resources.ApplyResources(Me.cboNamingConvention, "cboNamingConvention")
        Me.cboNamingConvention.Name = "cboNamingConvention"
        '
        'chkRetrieveAll
        '
        resources.ApplyResources(Me.chkRetrieveAll, "chkRetrieveAll")
        Me.chkRetrieveAll.Name = "chkRetrieveAll"
        Me.chkRetrieveAll.UseVisualStyleBackColor = True
        '
        'chkUseLocationInPath
        '
        resources.ApplyResources(Me.chkUseLocationInPath, "chkUseLocationInPath")
        Me.tpnlArchive.SetColumnSpan(Me.chkUseLocationInPath, 2)
        Me.chkUseLocationInPath.Name = "chkUseLocationInPath"
        Me.chkUseLocationInPath.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Controls.Add(Me.tabArchive)
        Me.TabControl.Controls.Add(Me.tabLogin)
        Me.TabControl.Controls.Add(Me.tabdigiCentral)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'tabLogin
        '
        Me.tabLogin.Controls.Add(Me.tpnlLogin)
        resources.ApplyResources(Me.tabLogin, "tabLogin")
        Me.tabLogin.Name = "tabLogin"
        Me.tabLogin.UseVisualStyleBackColor = True
        '
        'tpnlLogin
        '
        resources.ApplyResources(Me.tpnlLogin, "tpnlLogin")
        Me.tpnlLogin.Controls.Add(Label2, 0, 0)
        Me.tpnlLogin.Controls.Add(Label3, 0, 1)
        Me.tpnlLogin.Controls.Add(Me.txtAccountID, 1, 1)
        Me.tpnlLogin.Controls.Add(Label5, 0, 2)
        Me.tpnlLogin.Controls.Add(Me.txtUsername, 1, 2)
        Me.tpnlLogin.Controls.Add(Label6, 0, 3)
        Me.tpnlLogin.Controls.Add(Me.txtPassword, 1, 3)
        Me.tpnlLogin.Name = "tpnlLogin"
        '
        'txtAccountID
        '
        resources.ApplyResources(Me.txtAccountID, "txtAccountID")
        Me.txtAccountID.Name = "txtAccountID"
        '
        'txtUsername
        '
        resources.ApplyResources(Me.txtUsername, "txtUsername")
        Me.txtUsername.Name = "txtUsername"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'Options
        '
        Me.AcceptButton = Me.butOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butCancel
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butApply)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.tabdigiCentral.ResumeLayout(False)
        Me.tpnldigiCentral.ResumeLayout(False)
        Me.tpnldigiCentral.PerformLayout()
        CType(Me.spnProxyPortNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabArchive.ResumeLayout(False)
        Me.tpnlArchive.ResumeLayout(False)
        Me.tpnlArchive.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.tabLogin.ResumeLayout(False)
        Me.tpnlLogin.ResumeLayout(False)
        Me.tpnlLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents butApply As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents butOK As System.Windows.Forms.Button

    Friend WithEvents tabdigiCentral As TabPage
    Friend WithEvents tpnldigiCentral As TableLayoutPanel
    Friend WithEvents txtProxyPassword As TextBox
    Friend WithEvents txtProxyUsername As TextBox
    Friend WithEvents spnProxyPortNumber As NumericUpDown
    Friend WithEvents txtProxyServer As TextBox
    Friend WithEvents chkUseProxy As CheckBox
    Friend WithEvents butTestServer As Button
    Friend WithEvents txtServerURL As TextBox
    Friend WithEvents tabArchive As TabPage
    Friend WithEvents tpnlArchive As TableLayoutPanel
    Friend WithEvents cboNamingConvention As ComboBox
    Friend WithEvents butBrowse As Button
    Friend WithEvents txtArchiveFolder As TextBox
    Friend WithEvents TabControl As TabControl
    Friend WithEvents optIdentificationNone As RadioButton
    Friend WithEvents optIdentificationSpecify As RadioButton
    Friend WithEvents optIdentificationDefault As RadioButton
    Friend WithEvents txtProxyDomain As TextBox
    Friend WithEvents chkServerSSL As CheckBox
    Friend WithEvents tabLogin As TabPage
    Friend WithEvents tpnlLogin As TableLayoutPanel
    Friend WithEvents txtAccountID As TextBox
    Friend WithEvents txtUsername As TextBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents lblProtocol As Label
    Friend WithEvents chkRetrieveAll As CheckBox
    Friend WithEvents lblProxyServer As Label
    Friend WithEvents lblProxyPortNumber As Label
    Friend WithEvents lblProxyPassword As Label
    Friend WithEvents lblProxyDomain As Label
    Friend WithEvents lblProxyUsername As Label
    Friend WithEvents chkUseLocationInPath As CheckBox
End Class
