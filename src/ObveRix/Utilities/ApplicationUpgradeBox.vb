' Shows the upgrade dialog modally over an owner window and turns its dialog result into one of
' three upgrade choices.
Option Explicit On
Option Strict On

Namespace ObveRix.Utilities

	Friend NotInheritable Class ApplicationUpgradeBox

		Dim owner As IWin32Window = Nothing
		Dim messageBox As SoftwareUpgrade = Nothing
		Dim result As ApplicationUpgradeBoxResult

		Public Sub New(ByVal owner As IWin32Window, ByVal instruction As String, ByVal caption As String)
			Me.owner = owner
			messageBox = New SoftwareUpgrade
			messageBox.Title = caption
			messageBox.Prompt = instruction
		End Sub

		Public Property Instruction() As String

		Public Property Caption() As String

		Public Function Show() As ApplicationUpgradeBoxResult
			' OK maps to Download and Cancel to DoNotAskAgain. Any other result, such as Ignore
			' from the cancel button with the do-not-ask box unticked, maps to Remind.
			Select Case Me.messageBox.Show(Me.owner)
				Case DialogResult.OK
					Return ApplicationUpgradeBoxResult.Download
				Case DialogResult.Cancel
					Return ApplicationUpgradeBoxResult.DoNotAskAgain
				Case Else
					Return ApplicationUpgradeBoxResult.Remind
			End Select
		End Function

	End Class

	Friend Enum ApplicationUpgradeBoxResult
		Download
		Remind
		DoNotAskAgain
	End Enum

End Namespace
