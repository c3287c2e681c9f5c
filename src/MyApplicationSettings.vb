Imports System.IO
Imports System.Xml.Serialization

Namespace My

    ''' <summary>
    ''' The accounts and the program's own choices, kept in an XML file in the application data
    ''' folder. Loaded on first use; the defaults stand while no file has been loaded or saved.
    ''' </summary>
    Public Class MyApplicationSettings

        ''' <summary>
        ''' Lets only one SaveSettings call write the file at a time. Loading uses the module's
        ''' separate lock, which is taken inside this one when the settings are first read during a
        ''' save.
        ''' </summary>
        Private Shared ReadOnly saveLock As New Object()
        ''' <summary>
        ''' Shared, so it describes the one instance the module holds. It stays True until Load
        ''' deserializes a file or SaveSettings writes one.
        ''' </summary>
        Private Shared _isDefaults As Boolean = True

        ''' <summary>
        ''' ArrayList is untyped, so this attribute tells XmlSerializer to write and read its items
        ''' as ArchiveSetting elements.
        ''' </summary>
        <XmlArrayItem(GetType(ArchiveSetting))>
        Public Property ArchiveSettings As New ArrayList()

        Public Property ShowNotifications As Boolean = True

        Public Property NextCheckForUpdates As Date

        ''' <summary>
        ''' Hidden from the serializer so that DoNotAskVersionText carries the value. Its default is
        ''' 0.0.
        ''' </summary>
        <XmlIgnore>
        Public Property DoNotAskVersion As System.Version = New System.Version(0, 0)

        ''' <summary>
        ''' XmlSerializer cannot rebuild a Version, so it is stored as its text.
        ''' </summary>
        <XmlElement("DoNotAskVersion")>
        Public Property DoNotAskVersionText As String
            Get
                ' A Nothing version gives a null string, which XmlSerializer leaves out. On load,
                ' the property then keeps its initial 0.0 instead of Nothing.
                Return DoNotAskVersion?.ToString()
            End Get
            Set(value As String)
                ' Version.Parse needs at least major.minor; text such as "2" throws, and the
                ' failure comes out of Load's Deserialize call.
                DoNotAskVersion = If(value Is Nothing, Nothing, System.Version.Parse(value))
            End Set
        End Property

        Friend Shared ReadOnly Property FileName As String
            Get
                ' Built afresh on each access as
                ' ApplicationData\CompanyName\Title\ApplicationSettings.xml.
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                    My.Application.Info.CompanyName, My.Application.Info.Title, "ApplicationSettings.xml")
            End Get
        End Property

        Public Shared ReadOnly Property IsDefaults As Boolean
            Get
                ' Loading first lets a settings file already saved end the defaults.
                Dim loaded = MyApplicationSettingsProperty.ApplicationSettings
                Return _isDefaults
            End Get
        End Property

        Friend Shared Function Load() As MyApplicationSettings
            ' With no file, the defaults are returned and _isDefaults stays True.
            If Not File.Exists(FileName) Then Return New MyApplicationSettings()

            Using stream As New FileStream(FileName, FileMode.Open, FileAccess.Read)
                ' A malformed file throws out of Load. ApplicationSettings then keeps Nothing, so
                ' the next access tries the read again.
                Dim settings = DirectCast(New XmlSerializer(GetType(MyApplicationSettings)).Deserialize(stream), MyApplicationSettings)
                _isDefaults = False
                Return settings
            End Using
        End Function

        Public Shared Sub SaveSettings()
            SyncLock saveLock
                ' Creates the CompanyName\Title folders on the first save; it does nothing when
                ' they already exist.
                Directory.CreateDirectory(Path.GetDirectoryName(FileName))
                ' FileMode.Create truncates any earlier file. The instance written comes from the
                ' module and is loaded first if nothing has read it yet.
                Using stream As New FileStream(FileName, FileMode.Create, FileAccess.Write)
                    Dim serializer As New XmlSerializer(GetType(MyApplicationSettings))
                    serializer.Serialize(stream, MyApplicationSettingsProperty.ApplicationSettings)
                End Using
                _isDefaults = False
            End SyncLock
        End Sub

    End Class

    ''' <summary>
    ''' Lets callers reach the property as My.ApplicationSettings without naming the module.
    ''' </summary>
    <HideModuleName()>
    Friend Module MyApplicationSettingsProperty

        Private ReadOnly loadLock As New Object()
        Private _applicationSettings As MyApplicationSettings

        Friend ReadOnly Property ApplicationSettings As MyApplicationSettings
            Get
                ' The lock makes concurrent first accesses run Load once, and every caller shares
                ' the same instance afterward.
                SyncLock loadLock
                    If _applicationSettings Is Nothing Then
                        _applicationSettings = MyApplicationSettings.Load()
                    End If
                    Return _applicationSettings
                End SyncLock
            End Get
        End Property

    End Module

End Namespace
