' Makes a string usable as a file name.
Option Explicit On
Option Strict On

Imports System.IO

Namespace ObveRix.Utilities

	Friend Module PathHelper

#Region "Functions"

		Public Function RemoveInvalidFileNameChars(ByVal filename As String, ByVal replace As Char) As String
			' Replaces every character the platform rejects in file names, so "a:b?.txt" with '_'
			' gives "a_b_.txt".
			Dim invalidChars() As Char = Path.GetInvalidFileNameChars
			For Each invalidChar As Char In invalidChars
				filename = filename.Replace(invalidChar, replace)
			Next
			Return filename
		End Function

#End Region

	End Module

End Namespace
