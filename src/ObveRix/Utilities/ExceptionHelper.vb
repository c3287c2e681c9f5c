' Displays an exception in a dialog, owned by the currently active form when there is one.
Option Explicit On
Option Strict On

Imports Tachosys.MessageBox

Namespace ObveRix.Utilities

	Friend Module ExceptionHelper

#Region "Functions"

		Public Function ShowException(ex As Exception) As DialogResult
			' Clears the application-wide wait cursor so the pointer does not show busy while the
			' dialog is open.
			System.Windows.Forms.Application.UseWaitCursor = False
			Dim box As New Tachosys.MessageBox.ExceptionMessageBox(ex)
			Dim owner = Form.ActiveForm
			If owner Is Nothing Then
				Return box.Show(Nothing)
			Else
				Return box.Show(owner)
			End If
		End Function

		Public Sub ShowExceptionInfo(ex As Exception)
			' Same display as ShowException but with the information symbol; the dialog result is
			' discarded and the wait cursor is left as is.
			Dim box As New Tachosys.MessageBox.ExceptionMessageBox(ex) With {.Symbol = Tachosys.MessageBox.ExceptionMessageBoxSymbol.Information}
			Dim owner = Form.ActiveForm
			If owner Is Nothing Then
				box.Show(Nothing)
			Else
				box.Show(owner)
			End If
		End Sub

#End Region

	End Module


End Namespace
