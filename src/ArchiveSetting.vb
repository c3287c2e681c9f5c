Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO.Path
Imports digiCentralArchiveSync.ObveRix.Utilities

Public NotInheritable Class ArchiveSetting
	Implements ICloneable

	''' <summary>
	''' Default archive folder: a company-name subfolder, then an application-title subfolder, under
	''' the common documents folder. The shared constructor computes it once, before any instance
	''' initializer reads it.
	''' </summary>
	Private Shared pathSharedDoc As String
	''' <summary>
	''' Private, so XmlSerializer does not write it. The constructor fills it, and both password
	''' properties pass it to ProtectedData.
	''' </summary>
	Private entropy As Byte()

	Shared Sub New()
		pathSharedDoc = IO.Path.Combine(IO.Path.Combine(EnvironmentHelper.GetFolderPath(EnvironmentHelper.CSIDL.CSIDL_COMMON_DOCUMENTS), My.Application.Info.CompanyName),
		My.Application.Info.Title)
	End Sub

	Public AccountID As String = ""
	Public Username As String = ""

	''' <summary>
	''' Only this encrypted form is serialized, under the element name Password. The plain-text
	''' Password property is marked XmlIgnore.
	''' </summary>
	<XmlElement("Password")>
	Public PasswordEncrypted As Byte()


	Public ServerURL As String = ""
	Public ServerSSL As Boolean = True

	Public UseProxy As Boolean = False
	Public ProxyServer As String = ""
	Public ProxyPortNumber As Integer = 8080
	Public IdentificationMethod As ProxyIdentificationMethods = ProxyIdentificationMethods.None
	Public ProxyDomain As String = ""
	Public ProxyUsername As String = ""

	<XmlElement("ProxyPassword")>
	Public ProxyPasswordEncrypted As Byte()

	Public LastID As Integer = 0

	Public NamingConvention As Integer = 0
	Public UseLocationInPath As Boolean = False
	''' <summary>
	''' Reads pathSharedDoc, so every new instance starts with the shared default folder.
	''' </summary>
	Public ArchiveFolder As String = pathSharedDoc

	Public Sub New()
		entropy = UnicodeEncoding.Unicode.GetBytes("PASSPHRASE_PLACEHOLDER")
	End Sub


	<XmlIgnore>
	Public Property Password As String
		Get
			' An unset password returns Nothing instead of attempting decryption.
			If PasswordEncrypted Is Nothing Then Return Nothing

			' LocalMachine scope lets any account on the same machine decrypt the bytes. Bytes
			' produced on another machine make Unprotect throw a CryptographicException.
			Dim bytes = ProtectedData.Unprotect(PasswordEncrypted, entropy, DataProtectionScope.LocalMachine)
			Return UnicodeEncoding.Unicode.GetString(bytes)
		End Get
		Set(value As String)
			' The value must not be Nothing, because Encoding.GetBytes throws on a null string.
			Dim bytes = UnicodeEncoding.Unicode.GetBytes(value)
			PasswordEncrypted = ProtectedData.Protect(bytes, entropy, DataProtectionScope.LocalMachine)
		End Set
	End Property

	<XmlIgnore>
	Public Property ProxyPassword As String
		Get
			If ProxyPasswordEncrypted Is Nothing Then Return Nothing

			Dim bytes = ProtectedData.Unprotect(ProxyPasswordEncrypted, entropy, DataProtectionScope.LocalMachine)
			Return UnicodeEncoding.Unicode.GetString(bytes)
		End Get
		Set(value As String)
			Dim bytes = UnicodeEncoding.Unicode.GetBytes(value)
			ProxyPasswordEncrypted = ProtectedData.Protect(bytes, entropy, DataProtectionScope.LocalMachine)
		End Set
	End Property

	Public Function Clone() As Object Implements ICloneable.Clone
		' The copy is shallow, so the clone shares the byte arrays with the original. The setters
		' assign new arrays, so setting a password on one copy leaves the other unchanged.
		Return MemberwiseClone()
	End Function

End Class
