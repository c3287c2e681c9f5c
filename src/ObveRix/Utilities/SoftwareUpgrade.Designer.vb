Option Explicit On
Option Strict On

Namespace ObveRix.Utilities

	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
	Partial Class SoftwareUpgrade
		Inherits System.Windows.Forms.Form

		''' <summary>
		''' Erforderliche Designervariable.
		''' </summary>
		Private components As System.ComponentModel.IContainer

		''' <summary>
		''' Verwendete Ressourcen bereinigen.
		''' </summary>
		''' <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
		<System.Diagnostics.DebuggerNonUserCode()>
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			Try
				If disposing AndAlso components IsNot Nothing Then
					components.Dispose()
				End If
			Finally
				MyBase.Dispose(disposing)
			End Try
		End Sub

#Region "Vom Windows Form-Designer generierter Code"

		''' <summary>
		''' Erforderliche Methode für die Designerunterstützung.
		''' Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		''' </summary>
		<System.Diagnostics.DebuggerStepThrough()>
		Private Sub InitializeComponent()
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SoftwareUpgrade))
			Me.pictureIcon = New System.Windows.Forms.PictureBox()
			Me.labelPrompt = New System.Windows.Forms.Label()
			Me.buttonCancel = New System.Windows.Forms.Button()
			Me.checkDoNotAsk = New System.Windows.Forms.CheckBox()
			Me.buttonDownload = New System.Windows.Forms.Button()
			Me.buttonRemind = New System.Windows.Forms.Button()
			Dim tableLayoutPanelDialog As System.Windows.Forms.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
			Dim tableLayoutPanelFooter As System.Windows.Forms.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
			Dim tableLayoutPanelButtons As System.Windows.Forms.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
			tableLayoutPanelDialog.SuspendLayout()
			CType(Me.pictureIcon, System.ComponentModel.ISupportInitialize).BeginInit()
			tableLayoutPanelFooter.SuspendLayout()
			tableLayoutPanelButtons.SuspendLayout()
			Me.SuspendLayout()
			'
			'tableLayoutPanelDialog
			'
			resources.ApplyResources(tableLayoutPanelDialog, "tableLayoutPanelDialog")
			tableLayoutPanelDialog.Controls.Add(Me.pictureIcon, 0, 0)
			tableLayoutPanelDialog.Controls.Add(Me.labelPrompt, 1, 0)
			tableLayoutPanelDialog.Controls.Add(tableLayoutPanelFooter, 1, 2)
			tableLayoutPanelDialog.Controls.Add(tableLayoutPanelButtons, 1, 1)
			tableLayoutPanelDialog.Name = "tableLayoutPanelDialog"
			'
			'pictureIcon
			'
			resources.ApplyResources(Me.pictureIcon, "pictureIcon")
			Me.pictureIcon.Name = "pictureIcon"
			Me.pictureIcon.TabStop = False
			'
			'labelPrompt
			'
			resources.ApplyResources(Me.labelPrompt, "labelPrompt")
			Me.labelPrompt.Name = "labelPrompt"
			Me.labelPrompt.UseMnemonic = False
			'
			'tableLayoutPanelFooter
			'
			resources.ApplyResources(tableLayoutPanelFooter, "tableLayoutPanelFooter")
			tableLayoutPanelFooter.Controls.Add(Me.buttonCancel, 1, 0)
			tableLayoutPanelFooter.Controls.Add(Me.checkDoNotAsk, 0, 0)
			tableLayoutPanelFooter.Name = "tableLayoutPanelFooter"
			'
			'buttonCancel
			'
			resources.ApplyResources(Me.buttonCancel, "buttonCancel")
			Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.buttonCancel.Name = "buttonCancel"
			Me.buttonCancel.UseVisualStyleBackColor = True
			'
			'checkDoNotAsk
			'
			resources.ApplyResources(Me.checkDoNotAsk, "checkDoNotAsk")
			Me.checkDoNotAsk.Name = "checkDoNotAsk"
			Me.checkDoNotAsk.UseVisualStyleBackColor = True
			'
			'tableLayoutPanelButtons
			'
			resources.ApplyResources(tableLayoutPanelButtons, "tableLayoutPanelButtons")
			tableLayoutPanelButtons.Controls.Add(Me.buttonDownload, 0, 0)
			tableLayoutPanelButtons.Controls.Add(Me.buttonRemind, 1, 0)
			tableLayoutPanelButtons.Name = "tableLayoutPanelButtons"
			'
			'buttonDownload
			'
			resources.ApplyResources(Me.buttonDownload, "buttonDownload")
			Me.buttonDownload.DialogResult = System.Windows.Forms.DialogResult.OK
			Me.buttonDownload.Name = "buttonDownload"
			Me.buttonDownload.UseVisualStyleBackColor = True
			'
			'buttonRemind
			'
			resources.ApplyResources(Me.buttonRemind, "buttonRemind")
			Me.buttonRemind.DialogResult = System.Windows.Forms.DialogResult.Ignore
			Me.buttonRemind.Name = "buttonRemind"
			Me.buttonRemind.UseVisualStyleBackColor = True
			'
			'SoftwareUpgrade
			'
			Me.AcceptButton = Me.buttonDownload
			resources.ApplyResources(Me, "$this")
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.CancelButton = Me.buttonCancel
			Me.Controls.Add(tableLayoutPanelDialog)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "SoftwareUpgrade"
			Me.ShowInTaskbar = False
			tableLayoutPanelDialog.ResumeLayout(False)
			tableLayoutPanelDialog.PerformLayout()
			CType(Me.pictureIcon, System.ComponentModel.ISupportInitialize).EndInit()
			tableLayoutPanelFooter.ResumeLayout(False)
			tableLayoutPanelFooter.PerformLayout()
			tableLayoutPanelButtons.ResumeLayout(False)
			tableLayoutPanelButtons.PerformLayout()
			Me.ResumeLayout(False)

		End Sub
		Private WithEvents pictureIcon As PictureBox
		Private WithEvents labelPrompt As Label
		Friend WithEvents buttonCancel As Button
		Private WithEvents checkDoNotAsk As CheckBox
		Private WithEvents buttonDownload As Button
		Private WithEvents buttonRemind As Button

#End Region

	End Class

End Namespace
