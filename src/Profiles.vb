' Lets the user manage the list of archive settings in an owner-drawn list box, edit the
' show-notifications option, and save both back to the application settings. OnLoad fills the list
' with clones of the stored settings, so Add, Edit and Delete change only those copies until
' butApply_Click writes them back and saves. ListBox_DrawItem paints each item and records where
' its archive-folder link was drawn in hotspots. The mouse handlers read that array to show a hand
' cursor over the link and to open the folder on click. The Apply button's Enabled state marks
' unsaved changes.
Imports digiCentralArchiveSync.ObveRix.Utilities

Public Class Profiles
	''' <summary>
	''' True while OnLoad fills the controls, so that setting the checkbox there does not enable
	''' Apply.
	''' </summary>
	Private _codeUpdating As Boolean = False
	''' <summary>
	''' One rectangle per list item, at the same index, giving the folder link's area with Y
	''' measured from the item's top edge.
	''' </summary>
	Private hotspots() As Rectangle

#Region "Constructors"
	Public Sub New()
		Me.InitializeComponent()
		Me.Icon = My.Resources.App
		FontHelper.UseStandardFont(Me.Controls)
		' Each item shows five text rows plus padding; for example, a "W" height of 15 gives 15 *
		' 5 + 12 = 87 pixels.
		Me.ListBox.ItemHeight = TextRenderer.MeasureText("W", Me.ListBox.Font).Height * 5 + 12
	End Sub
#End Region

#Region "OverrideMethods"
	Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
		MyBase.OnLoad(e)

		'Suppress Changes
		Me._codeUpdating = True

		Try
			'Resize Hotspot List
			ReDim Me.hotspots(My.MyApplicationSettingsProperty.ApplicationSettings.ArchiveSettings.Count - 1)

			'Load ListBox
			Me.ListBox.Items.Clear()
			Dim setting As ArchiveSetting

			For Each setting In My.MyApplicationSettingsProperty.ApplicationSettings.ArchiveSettings
				' Clones are listed so edits do not touch the stored settings before Apply.
				Me.ListBox.Items.Add(setting.Clone)
			Next

			'ShowNotification
			Me.checkBoxShowNotification.Checked = My.MyApplicationSettingsProperty.ApplicationSettings.ShowNotifications
		Catch ex As Exception
			' The Finally block still clears _codeUpdating after an error is shown.
			ExceptionHelper.ShowException(ex)
		Finally
			'Restore Automatic Changing
			Me._codeUpdating = False
		End Try
	End Sub
#End Region

	Private Sub butApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butApply.Click
		If Me.butApply.Enabled Then

			' The stored collection is replaced as a whole with the list's current items, in
			' display order.
			Dim archiveSettings As New ArrayList

			Dim setting As ArchiveSetting
			For Each setting In Me.ListBox.Items
				archiveSettings.Add(setting)
			Next

			My.MyApplicationSettingsProperty.ApplicationSettings.ArchiveSettings = archiveSettings

			My.MyApplicationSettingsProperty.ApplicationSettings.ShowNotifications = Me.checkBoxShowNotification.Checked

			My.MyApplicationSettings.SaveSettings()
			' Disabling Apply marks the settings as saved, so a later OK click does not save them
			' again.
			Me.butApply.Enabled = False
		End If
	End Sub

	Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
		' Invoke on the form's own thread runs the Apply handler at once, before the check below.
		Me.Invoke(New EventHandler(AddressOf butApply_Click))

		' The dialog closes with OK only when Apply ends disabled, that is, when there was nothing
		' left to save.
		If Not Me.butApply.Enabled Then Me.DialogResult = Windows.Forms.DialogResult.OK
	End Sub

	Private Sub AddToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripButton.Click
		' The Options dialog edits whatever setting is assigned to it; a new blank setting starts
		' the add.
		Options.ArchiveSetting = New ArchiveSetting

		If Options.ShowDialog() = Windows.Forms.DialogResult.OK Then
			' DrawItem writes hotspots(e.Index), and may draw the new item during Add, so the array
			' has to grow before the list does.
			Array.Resize(Me.hotspots, Me.ListBox.Items.Count + 1)
			Me.ListBox.Items.Add(Options.ArchiveSetting)

			Me.butApply.Enabled = True
		End If
	End Sub

	Private Sub EditToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripButton.Click
		If Me.ListBox.SelectedIndex <> -1 Then
			' The selected item itself is passed to the dialog, not a copy.
			Options.ArchiveSetting = DirectCast(Me.ListBox.Items(Me.ListBox.SelectedIndex), ArchiveSetting)

			If Options.ShowDialog() = Windows.Forms.DialogResult.OK Then
				Me.ListBox.Items.Item(Me.ListBox.SelectedIndex) = Options.ArchiveSetting

				Me.butApply.Enabled = True
			End If
		End If
	End Sub

	Private Sub DeleteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripButton.Click
		If Me.ListBox.SelectedIndex <> -1 Then
			Me.ListBox.Items.RemoveAt(Me.ListBox.SelectedIndex)

			' Keeps the array the same length as the list, so item indices still match hotspot
			' indices.
			Array.Resize(Me.hotspots, Me.ListBox.Items.Count)

			Me.butApply.Enabled = True
		End If
	End Sub

	Private Sub ListBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox.DrawItem
		If e.Index < 0 OrElse e.Index > Me.ListBox.Items.Count Then Exit Sub

		Dim setting As ArchiveSetting = DirectCast(Me.ListBox.Items(e.Index), ArchiveSetting)

		Dim itemBounds As Rectangle = e.Bounds
		' DrawRectangle covers one pixel more than the given width, so narrowing by one keeps the
		' right border inside the item.
		itemBounds.Width -= 1

		'Draw Border
		Dim textColor As Color = SystemColors.WindowText
		Dim hotColor As Color = SystemColors.HotTrack

		If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
			textColor = SystemColors.HighlightText
			hotColor = SystemColors.HighlightText
			e.Graphics.FillRectangle(SystemBrushes.Highlight, itemBounds)
		Else
			e.Graphics.FillRectangle(SystemBrushes.Window, itemBounds)
			e.Graphics.DrawRectangle(SystemPens.Control, itemBounds)
		End If

		Dim x As Integer
		Dim y As Integer
		Dim textSize As Size

		y = itemBounds.Y + 3
		' Each value is drawn just after its measured label; rows move down by the label's
		' measured height.
		x = 6

		TextRenderer.DrawText(e.Graphics, My.Resources.Server, Me.ListBox.Font, New Point(x, y), textColor)
		textSize = TextRenderer.MeasureText(e.Graphics, My.Resources.Server, Me.ListBox.Font)
		TextRenderer.DrawText(e.Graphics, setting.ServerURL, Me.ListBox.Font, New Point(x + textSize.Width, y), textColor)

		y += textSize.Height

		TextRenderer.DrawText(e.Graphics, My.Resources.AccountID, Me.ListBox.Font, New Point(x, y), textColor)
		textSize = TextRenderer.MeasureText(e.Graphics, My.Resources.AccountID, Me.ListBox.Font)
		TextRenderer.DrawText(e.Graphics, setting.AccountID, Me.ListBox.Font, New Point(x + textSize.Width, y), textColor)

		' Account and user share one row, with the user label starting at half the item width.
		x = itemBounds.Width \ 2

		TextRenderer.DrawText(e.Graphics, My.Resources.User, Me.ListBox.Font, New Point(x, y), textColor)
		textSize = TextRenderer.MeasureText(e.Graphics, My.Resources.User, Me.ListBox.Font)
		TextRenderer.DrawText(e.Graphics, setting.Username, Me.ListBox.Font, New Point(x + textSize.Width, y), textColor)

		y += textSize.Height
		x = 6

		TextRenderer.DrawText(e.Graphics, My.Resources.NamingConvention, Me.ListBox.Font, New Point(x, y), textColor)
		textSize = TextRenderer.MeasureText(e.Graphics, My.Resources.NamingConvention, Me.ListBox.Font)
		' The stored naming-convention key is turned into its description through a fresh
		' NamingConventions lookup.
		TextRenderer.DrawText(e.Graphics, CStr(New NamingConventions().Item(setting.NamingConvention).Description), Me.ListBox.Font, New Point(x + textSize.Width, y), textColor)

		y += textSize.Height
		x = 6

		TextRenderer.DrawText(e.Graphics, My.Resources.FolderLocation, Me.ListBox.Font, New Point(x, y), textColor)
		textSize = TextRenderer.MeasureText(e.Graphics, My.Resources.FolderLocation, Me.ListBox.Font)
		y += textSize.Height
		x = 6
		Using linkFont As New Font(Me.ListBox.Font, FontStyle.Underline)
			' PathEllipsis shortens a long folder path inside the item width instead of letting it
			' overflow.
			TextRenderer.DrawText(e.Graphics, setting.ArchiveFolder, linkFont, New Rectangle(x, y, itemBounds.Width, textSize.Height), hotColor, TextFormatFlags.PathEllipsis)
			' It is measured with the same font, bounds and flags as the drawing above, so the
			' hotspot matches the visible link.
			Dim requiredSize As Size = TextRenderer.MeasureText(e.Graphics, setting.ArchiveFolder, linkFont, New Size(itemBounds.Width, textSize.Height), TextFormatFlags.PathEllipsis)
			' Storing Y relative to the item keeps the hotspot valid when the list scrolls; for
			' example, an item at Y 87 with a link row at 135 stores 48.
			Me.hotspots(e.Index) = New Rectangle(New Point(x, y - itemBounds.Y), requiredSize)
		End Using
	End Sub

	Private Sub ListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox.SelectedIndexChanged
		Me.EditToolStripButton.Enabled = Not (Me.ListBox.SelectedIndex = -1)
		Me.DeleteToolStripButton.Enabled = Not (Me.ListBox.SelectedIndex = -1)
	End Sub

	Private Sub ListBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox.MouseClick
		Dim index As Integer = Me.ListBox.IndexFromPoint(e.Location)
		' The click point is moved into item-relative coordinates before it is tested against the
		' stored hotspot.
		If index > -1 AndAlso Me.hotspots(index).Contains(e.X, e.Y - Me.ListBox.GetItemRectangle(index).Y) Then
			Using New Hourglass
				' Starts empty so the error message can still be formatted if reading the folder
				' fails.
				Dim folder As String = ""

				Try
					folder = DirectCast(Me.ListBox.Items(index), ArchiveSetting).ArchiveFolder
					' Starting a folder path asks the shell to open that folder.
					Process.Start(folder)
				Catch ex As Exception
					Dim message As String = String.Format(My.Resources.ArchiveFolderError, folder)
					ExceptionHelper.ShowException(New ApplicationException(message, ex))
				End Try
			End Using
		End If
	End Sub

	Private Sub ListBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox.MouseLeave
		Me.ListBox.Cursor = Cursors.Default
	End Sub

	Private Sub ListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox.MouseMove
		Dim index As Integer = Me.ListBox.IndexFromPoint(e.Location)
		If index > -1 Then
			Dim hitPoint As Point = e.Location
			' Same item-relative conversion as in the click handler.
			hitPoint.Offset(0, -Me.ListBox.GetItemRectangle(index).Y)

			If Me.hotspots(index).Contains(hitPoint) Then
				Me.ListBox.Cursor = Cursors.Hand
				Exit Sub
			End If
		End If
		' Falls back to the default cursor when the pointer is off any item or off the link.
		Me.ListBox.Cursor = Cursors.Default
	End Sub

	Private Sub ListBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox.Resize
		' Keeps the checkbox below the list, with a gap equal to its left margin; for example, a
		' list at top 30 with height 200 and a left of 12 gives a top of 242.
		Me.checkBoxShowNotification.Top = Me.ListBox.Top + Me.ListBox.Height + Me.checkBoxShowNotification.Left
	End Sub

	Private Sub checkBoxShowNotification_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkBoxShowNotification.CheckedChanged
		' Only a user change marks the settings as unsaved.
		If Not Me._codeUpdating Then Me.butApply.Enabled = True
	End Sub

End Class


Public Class ListBoxNoFlicker
	Inherits ListBox

#Region "Constructors"
	Public Sub New()
		' Double buffering paints each owner-drawn redraw off screen first, so the visible list is
		' updated in one step.
		Me.DoubleBuffered = True
	End Sub
#End Region

End Class
