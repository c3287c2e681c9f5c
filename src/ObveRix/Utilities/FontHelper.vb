' Applies one standard 8.25-point font to a whole control tree, taking the first installed family
' from a short preference list.
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D

Namespace ObveRix.Utilities

	Friend Module FontHelper

#Region "Fields"

		Private Const StandardFontSize As Single = 8.25F
		Private Const StandardFontUnitPoint As GraphicsUnit = GraphicsUnit.Point

#End Region

#Region "Functions"

		Public Sub UseStandardFont(ByVal controls As Control.ControlCollection)
			Dim fontFamilyStandard As FontFamily = StandardFontFamily()
			Using standardFont As New Font(fontFamilyStandard, StandardFontSize, StandardFontUnitPoint)
				' Recurses into each child collection so nested containers are covered. Every
				' control gets its own new Font that keeps its current style, such as bold,
				' because the template is disposed when the Using block ends.
				For Each ctrl As Control In controls
					ctrl.Font = New Font(standardFont, ctrl.Font.Style)
					UseStandardFont(ctrl.Controls)
				Next
			End Using
		End Sub

		Public Function StandardFontFamily() As FontFamily
			' Preference order is Tahoma, then Microsoft Sans Serif, then the generic sans-serif
			' family.
			If FontFamilyExists("Tahoma") Then
				Return New FontFamily("Tahoma")
			ElseIf FontFamilyExists("Microsoft Sans Serif") Then
				Return New FontFamily("Microsoft Sans Serif")
			Else
				Return FontFamily.GenericSansSerif
			End If
		End Function

		Private Function FontFamilyExists(ByVal name As String) As Boolean
			Try
				' The FontFamily constructor throws for a name that isn't installed; the test
				' instance is disposed straight away.
				Using testFamily As New FontFamily(name)
					Return True
				End Using
			Catch
				Return False
			End Try
		End Function

#End Region

	End Module

End Namespace
