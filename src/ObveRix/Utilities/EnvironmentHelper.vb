' Resolves a Windows special folder to its current path through the shell32 SHGetFolderPath call.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Text

Namespace ObveRix.Utilities

	Friend Module EnvironmentHelper

#Region "WIN32 API - CSIDL"

		Private Const SHGFP_TYPE_CURRENT As Integer = 0
		Private Const S_OK As Integer = 0

		Public Enum CSIDL As Integer
			''' Windows\Profiles\All Users\Documents
			CSIDL_COMMON_DOCUMENTS = &H2E
		End Enum

		<DllImport("shell32.dll")>
		Private Function SHGetFolderPath(ByVal hwndOwner As IntPtr, ByVal nFolder As Integer, ByVal hToken As IntPtr, ByVal dwFlags As Integer, ByVal pszPath As StringBuilder) As Integer
		End Function

#End Region

#Region "Functions"

		Public Function GetFolderPath(ByVal folder As CSIDL) As String
			' The native call writes the path into this preallocated buffer; 300 characters
			' exceeds the classic 260-character path limit.
			Dim path As New StringBuilder(300)
			' SHGFP_TYPE_CURRENT asks for the folder's current location; any HRESULT other than
			' S_OK raises DirectoryNotFoundException rather than returning an empty path.
			If SHGetFolderPath(IntPtr.Zero, folder, IntPtr.Zero, SHGFP_TYPE_CURRENT, path) <> S_OK Then
				Throw New System.IO.DirectoryNotFoundException()
			End If
			Return path.ToString
		End Function

#End Region

	End Module


End Namespace
