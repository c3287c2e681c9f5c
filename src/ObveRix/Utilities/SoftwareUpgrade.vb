' Modal upgrade prompt: Show displays it over an owner, and Prompt sets the message and resizes
' the window to fit it. The cancel button reports whether the do-not-ask box was ticked.
Option Explicit On
Option Strict On

Namespace ObveRix.Utilities

	Public Class SoftwareUpgrade

		Public Sub New()
			InitializeComponent()
		End Sub

		Public Overloads Function Show(ByVal owner As IWin32Window) As DialogResult
			Return MyBase.ShowDialog(owner)
		End Function

		Public Overloads Function Show(ByVal owner As IWin32Window, ByVal prompt As String) As DialogResult
			Me.Prompt = prompt
			Return Show(owner)
		End Function

		Public Property Prompt() As String
			Get
				Return Me.labelPrompt.Text
			End Get
			Set(ByVal value As String)
				Me.labelPrompt.Text = value
				Dim textSize = TextRenderer.MeasureText(Me.labelPrompt.Text, Me.labelPrompt.Font, Me.labelPrompt.Size, TextFormatFlags.WordBreak)
				' Grows or shrinks the form by the gap between the label's height and the wrapped
				' text or the icon, whichever is taller. For example, a label of 100, text of 40
				' and an icon of 32 shorten the form by 60.
				Me.Height = Me.Height - (Me.labelPrompt.Height - Math.Max(textSize.Height, Me.pictureIcon.Height))
			End Set
		End Property

		Public Property Title() As String
			Get
				Return Me.Text
			End Get
			Set(ByVal value As String)
				Me.Text = value
			End Set
		End Property

		Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
			' Cancel signals a ticked do-not-ask box and Ignore a plain dismissal;
			' ApplicationUpgradeBox maps these to DoNotAskAgain and Remind.
			Me.DialogResult = If(checkDoNotAsk.Checked, DialogResult.Cancel, DialogResult.Ignore)
		End Sub

		Private Sub pictureIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pictureIcon.Paint
			' Draws the system information icon at the picture box's top-left on every repaint.
			e.Graphics.DrawIcon(SystemIcons.Information, 0, 0)
		End Sub

	End Class

End Namespace
