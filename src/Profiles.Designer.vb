<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Profiles
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Profiles))
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.AddToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.EditToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.butApply = New System.Windows.Forms.Button
        Me.checkBoxShowNotification = New System.Windows.Forms.CheckBox
        Me.ListBox = New digiCentralArchiveSync.ListBoxNoFlicker
        Me.ToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip
        '
        resources.ApplyResources(Me.ToolStrip, "ToolStrip")
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripButton, Me.EditToolStripButton, Me.DeleteToolStripButton})
        Me.ToolStrip.Name = "ToolStrip"
        '
        'AddToolStripButton
        '
        resources.ApplyResources(Me.AddToolStripButton, "AddToolStripButton")
        Me.AddToolStripButton.Image = My.Resources.plus
        Me.AddToolStripButton.Name = "AddToolStripButton"
        '
        'EditToolStripButton
        '
        resources.ApplyResources(Me.EditToolStripButton, "EditToolStripButton")
        Me.EditToolStripButton.Image = My.Resources.pencil
        Me.EditToolStripButton.Name = "EditToolStripButton"
        '
        'DeleteToolStripButton
        '
        resources.ApplyResources(Me.DeleteToolStripButton, "DeleteToolStripButton")
        Me.DeleteToolStripButton.Image = My.Resources.cross
        Me.DeleteToolStripButton.Name = "DeleteToolStripButton"
        '
        'butOK
        '
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.Name = "butOK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butApply
        '
        resources.ApplyResources(Me.butApply, "butApply")
        Me.butApply.Name = "butApply"
        Me.butApply.UseVisualStyleBackColor = True
        '
        'checkBoxShowNotification
        '
        resources.ApplyResources(Me.checkBoxShowNotification, "checkBoxShowNotification")
        Me.checkBoxShowNotification.Name = "checkBoxShowNotification"
        Me.checkBoxShowNotification.UseVisualStyleBackColor = True
        '
        'ListBox
        '
        resources.ApplyResources(Me.ListBox, "ListBox")
        Me.ListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox.FormattingEnabled = True
        Me.ListBox.Name = "ListBox"
        '
        'Profiles
        '
        Me.AcceptButton = Me.butOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butCancel
        Me.Controls.Add(Me.checkBoxShowNotification)
        Me.Controls.Add(Me.ListBox)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butApply)
        Me.Controls.Add(Me.ToolStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Profiles"
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents AddToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EditToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butApply As System.Windows.Forms.Button
    Friend WithEvents ListBox As digiCentralArchiveSync.ListBoxNoFlicker
    Friend WithEvents checkBoxShowNotification As System.Windows.Forms.CheckBox
End Class
