Imports BrandPridelio.TutorCommon
Imports System.IO

''' <summary>
''' Keeps the Tutor application's settings in one XML file under the common application data folder.
''' Each property getter reads its attribute fresh from the file, checks it, falls back to a
''' default, a registry value or a derived value, and caches the result in its m_ field. Each setter
''' stores into its field and then rewrites the whole file from all fields through WriteAppSettings.
''' Because a write emits every field, a setter called before the other getters have loaded their
''' fields writes those fields' initial values back to the file.
''' </summary>
Public Class clsAppSettings
    Implements IDisposable
    ''' <summary>
    ''' Holds the parsed file between ReadAppDataSet and ClearAppDataset. With SingleRead on, it is
    ''' dropped after every read, so each getter sees the current file contents.
    ''' </summary>
    Private m_AppDataSet As DataSet
    ''' <summary>
    ''' When True (the default), every read parses the file again and ClearAppDataset drops the
    ''' DataSet afterwards. When False, the first parse is kept and reused, so later changes to the
    ''' file are not seen while this DataSet is held.
    ''' </summary>
    Private m_bSingleRead As Boolean = True
    ''' <summary>
    ''' Starts True and is set to the outcome of each WriteAppSettings call. VerifySettingsFolder,
    ''' VerifySettingsFile and IsSettingsFolderWritable only ever lower it to False, after a caught
    ''' exception or a failed test.
    ''' </summary>
    Private m_bWritingPossible As Boolean = True
    ''' <summary>
    ''' Decides whether a failed WriteAppSettings also shows a warning box. The caught exception is
    ''' logged either way.
    ''' </summary>
    Private m_bShowWriteErrors As Boolean = True
    ''' <summary>
    ''' Set only by ClearSettingsFile. InternetPorts uses it to decide whether a missing port list
    ''' gets the brand default or stays empty.
    ''' </summary>
    Private m_bCreatedNewSettingsFile As Boolean

    Private m_sCulture As String
    Private m_sFolder As String
    Private m_sStudentInstallPath As String = ""
    Private m_sAppSettingFilename As String = ""
    Private m_sLastTutor As String = ""
    Private m_sTutConfPath As String
    Private m_sCheckResult As String = ""
    Private m_sInstallVersion As String = ""
    Private m_sSelectedStreamerAddress As String = ""
    ''' <summary>
    ''' These three strings start empty because their getters treat an empty value as not yet loaded
    ''' and only then consult the file.
    ''' </summary>
    Private m_sTutorPlayer As String = ""
    Private m_sInternetPorts As String = ""
    Private m_sInternetBrowsers As String = ""
    Private m_bVADEnabled As Boolean = True
    Private m_bVADCustomSettingsEnabled As Boolean = False
    ''' <summary>
    ''' The VADSensitivity getter and setter keep this value within -100 to -20, so the initial -20
    ''' sits at the upper end of that range.
    ''' </summary>
    Private m_iVADSensitivity As Integer = -20
    Private m_iConnectionMode As ConnectionType = ConnectionType.LAN
    Private m_bUseUnicast As Boolean
    Private m_iAudioMode As Integer
    Private m_iBlockBrowsers As Integer
    Private m_iFileCollectType As Integer
    Private m_iFileLaunchMode As Integer
    Private m_bAlwaysShare As Boolean
    Private m_bFileCollectAsSeparateStereo As Boolean
    Private m_iTutLogMode As Integer
    Private m_iInternetBlocking As Integer
    Private m_iThumbNailInterval As Integer
    Private m_iScreenTransfer As ScreenTransferFlag
    Private m_iSnapShotInterval As Integer
    Private m_iStreamTutorMediaFile As Integer
    Private m_iStreamTutorCD As Integer
    Private m_iTTSPlaybackRate As Integer
    Private m_iTTSAutomaticBookmarks As Integer
    Private m_iTTSAutomaticSubtitles As Integer
    Private m_iTTSAutomaticBeep As Integer
    Private m_iTTSAutomaticSilence As Integer
    Private m_iTTsAutomaticSilencePercentage As Integer
    Private m_sTTSVoiceCLSID As String
    Private m_iAudioLevelMax As Integer
    ''' <summary>
    ''' Stream setup values, keyed by the integer of each Streamer.Properties member. The list
    ''' starts empty rather than Nothing, so WriteAppSettings always emits a StreamSetupInfo
    ''' element, with empty attributes until values are stored.
    ''' </summary>
    Private m_oStreamSetupInfo As SortedList = New SortedList
    Private m_StudentNameSelection As StudentNameSelectionType = 0
    Private m_StudentIdentificationSelection As StudentIdentificationSelectionType = 0
    Private m_ViewInfo As ViewFlag

    ''' <summary>
    ''' Name of the settings file inside the folder that Initialize builds.
    ''' </summary>
    Private Const SETTING_FILE_NAME As String = "Tutor.Settings"
    ''' <summary>
    ''' The PN_ constants are the attribute and element names used in the file. When the file is
    ''' parsed into a DataSet, the attributes of the Settings element become columns of a "Settings"
    ''' table and each child element becomes a table of the same name, so reads find values by these
    ''' names.
    ''' </summary>
    Private Const PN_ADDRESS As String = "Address"
    Private Const PN_CONNECTIONMODE As String = "ConnectionMode"
    Private Const PN_USEUNICAST As String = "UseUnicast"
    Private Const PN_AUDIOMODE As String = "AudioMode"
    Private Const PN_FILECOLLECT_TYPE As String = "FileCollectType"
    Private Const PN_FILELAUNCH_MODE As String = "FileLaunchMode"
    Private Const PN_ALWAYS_SHARE As String = "AlwaysShare"
    Private Const PN_COLLECT_SEPARATE_STEREO As String = "CollectSeparatedStereo"
    Private Const PN_INSTALLVERSION As String = "InstallVersion"
    Private Const PN_INTERNETPORTS As String = "InternetPorts"
    Private Const PN_INTERNETBLOCKING As String = "InternetBlocking"
    Private Const PN_INTERNETBROWSERS As String = "InternetBrowsers"
    Private Const PN_LASTTUTOR As String = "LastTutor"
    Private Const PN_SCREENTRANSFER As String = "ScreenTransfer"
    Private Const PN_SELECTED_STREAMER As String = "SelectedStreamer"
    Private Const PN_SETTINGS As String = "Settings"
    Private Const PN_STREAMINFO As String = "StreamSetupInfo"
    Private Const PN_STREAMING_MODE As String = "SourceStreaming"
    Private Const PN_STREAMER As String = "Streamer"
    Private Const PN_STREAMERS As String = "Streamers"
    Private Const PN_STUDENTNAME_SELECTION As String = "StudentNameSelection"
    Private Const PN_STUDENTIDENT_SELECTION As String = "StudentIdentificationSelection"
    Private Const PN_TUTOR_PLAYER As String = "TutorPlayer"
    Private Const PN_VIEWINFO As String = "ViewInfo"
    Private Const PN_VIEWINFO_ISFIRSTTIME As String = "ViewInfoIsFirstTime"
    Private Const PN_TTS_PLAYBACKRATE As String = "TTSPlaybackRate"
    Private Const PN_TTS_AUTOMATICBOOKMARKS As String = "TTSAutomaticBookmarks"
    Private Const PN_TTS_AUTOMATICSUBTITLES As String = "TTSAutomaticSubtitles"
    Private Const PN_TTS_AUTOMATICBEEPS As String = "TTSAutomaticBeeps"
    Private Const PN_TTS_AUTOMATICSILENCE As String = "TTSAutomaticSilence"
    Private Const PN_TTS_AUTOMATICSILENCEPERCENTAGE As String = "TTSAutomaticSilencePercentage"
    Private Const PN_TTS_VOICE_CLSID As String = "TTSVoice"
    Private Const PN_VAD_ENABLED As String = "VADEnabled"
    Private Const PN_VAD_SENSITIVITY As String = "VADSensitivity"
    Private Const PN_VAD_CUSTOMSETTINGS As String = "VADCustomSettingsEnabled"

    ''' <summary>
    ''' Known video streamers, keyed by server address. Each value is a Hashtable of address, user
    ''' name and password keyed by Streamer.Properties members. It is created in New, filled by
    ''' AddStreamer, emptied by DeleteStreamer and written out as Streamer elements by
    ''' WriteAppSettings.
    ''' </summary>
    Public Streamers As SortedList

    ''' <summary>
    ''' Builds the settings folder from the common application data folder plus
    ''' BRAND.APPLICATION_BRANCH, then the full file name inside it. This must run before any
    ''' property or method touches the file, because until then the file name is empty.
    ''' AudioLevelMax gets 80 here and is never persisted.
    ''' </summary>
    Public Sub Initialize()
        ' Set application settings file folder
        m_sFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & IO.Path.DirectorySeparatorChar & BRAND.APPLICATION_BRANCH
        ' Set Settings filename
        m_sAppSettingFilename = m_sFolder & IO.Path.DirectorySeparatorChar & SETTING_FILE_NAME
        m_iAudioLevelMax = 80
    End Sub

    ''' <summary>
    ''' Releases the DataSet. Between calls it is only still held when SingleRead is False, because
    ''' otherwise ClearAppDataset drops it after each read.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Dispose managed resources.
            If m_AppDataSet IsNot Nothing Then m_AppDataSet.Dispose()
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Property VADCustomSettingsEnabled() As Boolean
        Get
            Dim sRetval As String = ""
            ' An absent or empty attribute returns False without touching the field, so the next
            ' WriteAppSettings stores whatever the field held before. A stored True reads back as
            ' "-1", and CBool turns any nonzero number into True.
            If ReadAppSetting(PN_VAD_CUSTOMSETTINGS, sRetval, False) Then
                m_bVADCustomSettingsEnabled = CBool(sRetval)
            Else
                Return False
            End If
            Return m_bVADCustomSettingsEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_bVADCustomSettingsEnabled = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' When the file has no value, this falls back to the machine-wide connection settings for the
    ''' current APPMODEL connection mode, not the ConnectionMode stored in this file. The mode is
    ''' rendered as the registry key text, and any mode not listed is treated as "LAN".
    ''' </summary>
    Public Property VADEnabled() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_VAD_ENABLED, sRetval, False) Then
                m_bVADEnabled = CBool(sRetval)
            Else ' Return the value from the registry.
                ' Render the connection mode in text.
                Dim sConnection As String = Nothing
                Select Case APPMODEL.ConnectionMode
                    Case ConnectionType.LAN
                        sConnection = "LAN"
                    Case ConnectionType.FastWLAN
                        sConnection = "FastWLAN"
                    Case ConnectionType.SlowWLAN
                        sConnection = "SlowWLAN"
                    Case Else
                        sConnection = "LAN"
                End Select
                ' The "Audio" property bag for that connection supplies VAD_Enabled, which is
                ' converted to Boolean on assignment.
                m_bVADEnabled = RegLOCALMACHINE.GetConnectionSettings(sConnection, "Audio").GetProperty("VAD_Enabled")
            End If
            Return m_bVADEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_bVADEnabled = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Uses the same file-then-registry lookup as VADEnabled, but reads VAD_VoiceActivationEnergy.
    ''' The result is clamped to -100..-20 whichever source it came from; for example, a stored -150
    ''' returns -100 and a registry value of -5 returns -20.
    ''' </summary>
    Public Property VADSensitivity() As Integer
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_VAD_SENSITIVITY, sRetval, False) Then
                m_iVADSensitivity = CInt(sRetval)
            Else ' Return the value from the registry.
                Dim pbTmp As STM.Objects.PropertyBag = Nothing
                ' Render the connection mode in text.
                Dim sConnection As String = Nothing
                Select Case APPMODEL.ConnectionMode
                    Case ConnectionType.LAN
                        sConnection = "LAN"
                    Case ConnectionType.FastWLAN
                        sConnection = "FastWLAN"
                    Case ConnectionType.SlowWLAN
                        sConnection = "SlowWLAN"
                    Case Else
                        sConnection = "LAN"
                End Select
                pbTmp = RegLOCALMACHINE.GetConnectionSettings(sConnection, "Audio")
                m_iVADSensitivity = pbTmp.GetProperty("VAD_VoiceActivationEnergy")
            End If
            If m_iVADSensitivity < -100 Then
                m_iVADSensitivity = -100
            End If
            If m_iVADSensitivity > -20 Then
                m_iVADSensitivity = -20
            End If
            Return m_iVADSensitivity
        End Get
        Set(ByVal Value As Integer)
            ' The setter clamps before writing, so out-of-range values never reach the file; for
            ' example, setting -10 stores -20.
            m_iVADSensitivity = Value
            If m_iVADSensitivity < -100 Then
                m_iVADSensitivity = -100
            End If
            If m_iVADSensitivity > -20 Then
                m_iVADSensitivity = -20
            End If
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Val tolerates trailing text and yields 0 for non-numeric text. Any value outside LAN..3,
    ''' such as a stored "7", falls back to LAN, and so does a missing or empty value.
    ''' </summary>
    Public Property ConnectionMode() As ConnectionType
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_CONNECTIONMODE, sRetval, False) Then
                m_iConnectionMode = Val(sRetval)
                If VerifyIntegerSetting(CInt(m_iConnectionMode), ConnectionType.LAN, 3) = False Then m_iConnectionMode = ConnectionType.LAN
            Else
                m_iConnectionMode = ConnectionType.LAN
            End If
            Return m_iConnectionMode
        End Get
        Set(ByVal Value As ConnectionType)
            m_iConnectionMode = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True when the attribute is absent. WriteAppSettings stores CInt of the Boolean,
    ''' so the file holds "-1" or "0", and CInt then CBool maps any nonzero number back to True.
    ''' </summary>
    Public Property UseUnicast() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_USEUNICAST, sRetval, False) Then
                m_bUseUnicast = CBool(CInt(sRetval))
            Else
                m_bUseUnicast = True
            End If
            Return m_bUseUnicast
        End Get
        Set(ByVal Value As Boolean)
            m_bUseUnicast = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Only 0 and 1 are accepted; anything else gives Normal. WriteAppSettings saves this field
    ''' only for the four DictateEnglish and TOFEnglish license products. For any other license the
    ''' file always receives Normal, whatever was set here.
    ''' </summary>
    Public Property AudioMode() As Integer
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_AUDIOMODE, sRetval, False) Then
                m_iAudioMode = CInt(sRetval)
                If VerifyIntegerSetting(m_iAudioMode, 0, 1) = False Then m_iAudioMode = AudioModeType.Normal
            Else
                m_iAudioMode = AudioModeType.Normal
            End If
            Return m_iAudioMode
        End Get
        Set(ByVal Value As Integer)
            m_iAudioMode = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Uses the two-argument ReadAppSetting, so an empty stored attribute is accepted as the
    ''' culture. The registry value is used only when the attribute is missing or the file cannot be
    ''' read.
    ''' </summary>
    Public Property Culture() As String
        Get
            Dim sRetval As String = ""
            If ReadAppSetting("Culture", sRetval) Then
                m_sCulture = sRetval
            Else
                m_sCulture = RegLOCALMACHINE.Culture
            End If
            Return m_sCulture
        End Get
        Set(ByVal Value As String)
            m_sCulture = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' The valid range is 0..3. An invalid, empty or missing value gets an OS-dependent default:
    ''' WAV collection on NT, Mff collection on any other version.
    ''' </summary>
    Public Property FileCollectType() As Integer
        Get
            Dim sRetval As String = ""
            Dim bDefaultValue As Boolean
            If ReadAppSetting(PN_FILECOLLECT_TYPE, sRetval, False) Then
                m_iFileCollectType = CInt(sRetval)
                If VerifyIntegerSetting(m_iFileCollectType, 0, 3) = False Then
                    ' The value is not OK -> use default values
                    bDefaultValue = True
                End If
            Else ' The value could not be read -> use default values
                bDefaultValue = True
            End If
            If bDefaultValue Then
                If APPMODEL.OSVersion = WinOSVersion.NT Then
                    m_iFileCollectType = BrandPridelio.TutorCommon.FileCollectType.CollectAsWav
                Else
                    m_iFileCollectType = BrandPridelio.TutorCommon.FileCollectType.CollectAsMff
                End If
            End If
            Return m_iFileCollectType
        End Get
        Set(ByVal Value As Integer)
            m_iFileCollectType = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Only 0 and 1 are accepted; anything else, or a missing value, gives CopyAndLaunch.
    ''' </summary>
    Public Property FileLaunchMode() As Integer
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_FILELAUNCH_MODE, sRetval, False) Then
                m_iFileLaunchMode = CInt(sRetval)
                If VerifyIntegerSetting(m_iFileLaunchMode, 0, 1) = False Then m_iFileLaunchMode = FileLaunchType.CopyAndLaunch
            Else
                m_iFileLaunchMode = FileLaunchType.CopyAndLaunch
            End If
            Return m_iFileLaunchMode
        End Get
        Set(ByVal Value As Integer)
            m_iFileLaunchMode = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Missing or empty means False. This holds for FileCollectSeparateAsStereo below as well.
    ''' </summary>
    Public Property AlwaysShare() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_ALWAYS_SHARE, sRetval, False) Then
                m_bAlwaysShare = CBool(sRetval)
            Else
                m_bAlwaysShare = False
            End If
            Return m_bAlwaysShare
        End Get
        Set(ByVal Value As Boolean)
            m_bAlwaysShare = Value
            WriteAppSettings()
        End Set
    End Property
    Public Property FileCollectSeparateAsStereo() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_COLLECT_SEPARATE_STEREO, sRetval, False) Then
                m_bFileCollectAsSeparateStereo = CBool(sRetval)
            Else
                m_bFileCollectAsSeparateStereo = False
            End If
            Return m_bFileCollectAsSeparateStereo
        End Get
        Set(ByVal Value As Boolean)
            m_bFileCollectAsSeparateStereo = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Stays empty until Initialize has run.
    ''' </summary>
    ReadOnly Property Folder() As String
        Get
            Return m_sFolder
        End Get
    End Property
    ''' <summary>
    ''' An empty stored value is returned as is. When the attribute is missing, the getter returns
    ''' "" but leaves m_sLastTutor unchanged, so a later write keeps the previous in-memory name.
    ''' </summary>
    Public Property LastTutor() As String
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_LASTTUTOR, sRetval) Then
                m_sLastTutor = sRetval
                Return sRetval
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            m_sLastTutor = Value
            WriteAppSettings()
        End Set
    End Property
    ReadOnly Property CreatedNewSettingsFile() As Boolean
        Get
            Return m_bCreatedNewSettingsFile
        End Get
    End Property
    Public Property InstallVersion() As String
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_INSTALLVERSION, sRetval, False) Then
                ' Version needs at least two numeric parts, so text such as "5" makes this
                ' constructor throw out of the getter.
                Dim Vers As New Version(CStr(sRetval))
                m_sInstallVersion = Vers.Major & "." & Vers.Minor
            Else
                m_sInstallVersion = ""
            End If
            Return m_sInstallVersion
        End Get
        Set(ByVal Value As String)
            m_sInstallVersion = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' The InternetBlocking attribute packs two flags, bit 1 for internet blocking and bit 2 for
    ''' browser blocking, which WriteAppSettings stores as a sum. This getter masks bit 1, so a
    ''' stored "3" or "1" gives True and "2" gives False. A missing value counts as blocked.
    ''' </summary>
    Property BlockInternet() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_INTERNETBLOCKING, sRetval, False) Then
                m_iInternetBlocking = CInt(sRetval) And 1
            Else
                m_iInternetBlocking = 1
            End If
            Return m_iInternetBlocking.Equals(1)
        End Get
        Set(ByVal Value As Boolean)
            ' The getter later compares this field against 1. WriteAppSettings adds
            ' m_iBlockBrowsers to it to form the stored number.
            m_iInternetBlocking = IIf(Value = True, InternetBlockingMode.InternetBlocking, 0)
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Reads the same InternetBlocking attribute as BlockInternet but masks bit 2. A stored "3" or
    ''' "2" gives True and "1" gives False; a missing value counts as blocked.
    ''' </summary>
    Property BlockBrowsers() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_INTERNETBLOCKING, sRetval, False) Then
                m_iBlockBrowsers = CInt(sRetval) And 2
            Else
                m_iBlockBrowsers = 2
            End If
            Return m_iBlockBrowsers.Equals(2)
        End Get
        Set(ByVal Value As Boolean)
            m_iBlockBrowsers = IIf(Value = True, InternetBlockingMode.BrowsersBlocking, 0)
            WriteAppSettings()
        End Set
    End Property
    Property InternetBrowsers() As String
        Get
            Dim sRetval As String = ""
            ' The file is read only while the cached string is empty. Once a non-empty list is
            ' held it is returned without rereading, so later edits to the file are not picked up.
            ' A missing or empty value gives BRAND.DEFAULT_INTERNET_BROWSERS.
            If m_sInternetBrowsers.Length = 0 Then
                If ReadAppSetting(PN_INTERNETBROWSERS, sRetval, False) Then
                    m_sInternetBrowsers = CStr(sRetval)
                Else
                    m_sInternetBrowsers = BRAND.DEFAULT_INTERNET_BROWSERS
                End If
            End If
            Return m_sInternetBrowsers
        End Get
        Set(ByVal Value As String)
            m_sInternetBrowsers = Value
            WriteAppSettings()
        End Set
    End Property
    Property InternetPorts() As String
        Get
            Dim sRetval As String = ""
            If m_sInternetPorts.Length = 0 Then
                If ReadAppSetting(PN_INTERNETPORTS, sRetval, False) Then
                    m_sInternetPorts = CStr(sRetval)
                Else
                    ' With no stored ports, the brand default applies only after ClearSettingsFile
                    ' has started a new settings file. Otherwise the list stays empty, and the
                    ' file is read again on every call.
                    If Me.CreatedNewSettingsFile Then
                        m_sInternetPorts = BRAND.DEFAULT_INTERNET_PORTS
                    Else
                        m_sInternetPorts = ""
                    End If
                End If
            End If
            Return m_sInternetPorts
        End Get
        Set(ByVal Value As String)
            m_sInternetPorts = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' The SourceStreaming attribute packs two flags, bit 1 for media files and bit 4 for CDs,
    ''' written as their sum. For example, a stored "5" makes both this property and StreamTutorCD
    ''' True, while "4" makes only StreamTutorCD True. A missing value means off.
    ''' </summary>
    Property StreamTutorMediaFile() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_STREAMING_MODE, sRetval, False) Then
                m_iStreamTutorMediaFile = CInt(sRetval) And 1
            Else
                m_iStreamTutorMediaFile = 0
            End If
            Return m_iStreamTutorMediaFile.Equals(1)
        End Get
        Set(ByVal Value As Boolean)
            m_iStreamTutorMediaFile = IIf(Value = True, SourceStreamingMode.MediaFiles, 0)
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' A missing or empty voice gives an empty string.
    ''' </summary>
    Property TTSVoice() As String
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_VOICE_CLSID, sRetval, False) Then
                m_sTTSVoiceCLSID = CStr(sRetval)
            Else
                m_sTTSVoiceCLSID = ""
            End If
            Return m_sTTSVoiceCLSID
        End Get
        Set(ByVal Value As String)
            m_sTTSVoiceCLSID = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Stored as 1 or 0. Only exactly 1 reads as True, so any other number, even a nonzero one,
    ''' reads as False, and a missing value reads as True. TTSAutomaticSubtitles, TTSAutomaticBeep
    ''' and TTSAutomaticSilence follow the same rules.
    ''' </summary>
    Property TTSAutomaticBookmarks() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_AUTOMATICBOOKMARKS, sRetval, False) Then
                m_iTTSAutomaticBookmarks = CInt(sRetval)
            Else
                m_iTTSAutomaticBookmarks = 1
            End If
            Return m_iTTSAutomaticBookmarks.Equals(1)
        End Get
        Set(ByVal Value As Boolean)
            m_iTTSAutomaticBookmarks = IIf(Value = True, 1, 0)
            WriteAppSettings()
        End Set
    End Property
    Property TTSAutomaticSubtitles() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_AUTOMATICSUBTITLES, sRetval, False) Then
                m_iTTSAutomaticSubtitles = CInt(sRetval)
            Else
                m_iTTSAutomaticSubtitles = 1
            End If
            Return m_iTTSAutomaticSubtitles.Equals(1)
        End Get
        Set(ByVal Value As Boolean)
            m_iTTSAutomaticSubtitles = IIf(Value = True, 1, 0)
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' There is no range check; a missing or empty value gives -2.
    ''' </summary>
    Property TTSPlaybackRate() As Integer
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_PLAYBACKRATE, sRetval, False) Then
                m_iTTSPlaybackRate = CInt(sRetval)
            Else
                m_iTTSPlaybackRate = -2
            End If
            Return m_iTTSPlaybackRate
        End Get
        Set(ByVal Value As Integer)
            m_iTTSPlaybackRate = Value
            WriteAppSettings()
        End Set
    End Property
    Property TTSAutomaticBeep() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_AUTOMATICBEEPS, sRetval, False) Then
                m_iTTSAutomaticBeep = CInt(sRetval)
            Else
                m_iTTSAutomaticBeep = 1
            End If
            Return m_iTTSAutomaticBeep.Equals(1)
        End Get
        Set(ByVal Value As Boolean)
            m_iTTSAutomaticBeep = IIf(Value = True, 1, 0)
            WriteAppSettings()
        End Set
    End Property
    Property TTSAutomaticSilence() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_AUTOMATICSILENCE, sRetval, False) Then
                m_iTTSAutomaticSilence = CInt(sRetval)
            Else
                m_iTTSAutomaticSilence = 1
            End If
            Return m_iTTSAutomaticSilence.Equals(1)
        End Get
        Set(ByVal Value As Boolean)
            m_iTTSAutomaticSilence = IIf(Value = True, 1, 0)
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' There is no range check; a missing or empty value gives 150.
    ''' </summary>
    Property TTSAutomaticSilencePercentage() As Integer
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_TTS_AUTOMATICSILENCEPERCENTAGE, sRetval, False) Then
                m_iTTsAutomaticSilencePercentage = CInt(sRetval)
            Else
                m_iTTsAutomaticSilencePercentage = 150
            End If
            Return m_iTTsAutomaticSilencePercentage
        End Get
        Set(ByVal Value As Integer)
            m_iTTsAutomaticSilencePercentage = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Masks bit 4 of SourceStreaming; see StreamTutorMediaFile for how the two flags are combined.
    ''' </summary>
    Property StreamTutorCD() As Boolean
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_STREAMING_MODE, sRetval, False) Then
                m_iStreamTutorCD = CInt(sRetval) And 4
            Else
                m_iStreamTutorCD = 0
            End If
            Return m_iStreamTutorCD.Equals(4)
        End Get
        Set(ByVal Value As Boolean)
            m_iStreamTutorCD = IIf(Value = True, SourceStreamingMode.CDs, 0)
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' This getter does not consult the file. The field is loaded by ReadInstalledVideoStreamers
    ''' and cleared by DeleteStreamer when the selected server is removed.
    ''' </summary>
    Property SelectedStreamerAddress() As String
        Get
            Return m_sSelectedStreamerAddress
        End Get
        Set(ByVal oValue As String)
            m_sSelectedStreamerAddress = oValue
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Checks the disk at the moment of the call, with a new FileInfo each time.
    ''' </summary>
    ReadOnly Property SettingsFileExists() As Boolean
        Get
            Dim oFI As IO.FileInfo

            oFI = New IO.FileInfo(m_sAppSettingFilename)
            Return oFI.Exists
        End Get
    End Property
    ''' <summary>
    ''' The stored number is taken without validation; a missing value gives ScreenTransferOnTutor.
    ''' </summary>
    Property ScreenTransfer() As ScreenTransferFlag
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_SCREENTRANSFER, sRetval, False) Then
                m_iScreenTransfer = CInt(sRetval)
            Else
                m_iScreenTransfer = ScreenTransferFlag.ScreenTransferOnTutor
            End If
            Return m_iScreenTransfer
        End Get
        Set(ByVal Value As ScreenTransferFlag)
            m_iScreenTransfer = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Kept in memory only. It is not written to the file and is reset to 80 by Initialize.
    ''' </summary>
    Property AudioLevelMax() As Integer
        Get
            Return m_iAudioLevelMax
        End Get
        Set(ByVal Value As Integer)
            m_iAudioLevelMax = Value
        End Set
    End Property
    Public ReadOnly Property SettingsFileFullName As String
        Get
            Return Me.m_sAppSettingFilename
        End Get
    End Property
    ''' <summary>
    ''' Kept in memory only; it is not saved to the file.
    ''' </summary>
    Property ShowWriteErrors() As Boolean
        Get
            Return m_bShowWriteErrors
        End Get
        Set(ByVal Value As Boolean)
            m_bShowWriteErrors = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept in memory only. It takes effect at the next ReadAppDataSet or ClearAppDataset call.
    ''' </summary>
    Property SingleRead() As Boolean
        Get
            Return m_bSingleRead
        End Get
        Set(ByVal Value As Boolean)
            m_bSingleRead = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts 5000 through 3,600,000 (60*60*1000). For example, a stored 1000 fails the check and
    ''' the registry value is used instead; that registry value is not range checked.
    ''' </summary>
    Property SnapShotInterval() As Integer
        Get
            Dim bDefaultValue As Boolean
            Dim sRetval As String = ""
            If ReadAppSetting("SnapShotInterval", sRetval, False) Then
                m_iSnapShotInterval = CInt(sRetval)
                bDefaultValue = Not VerifyIntegerSetting(m_iSnapShotInterval, 5000, 60 * 60 * 1000)
            Else
                bDefaultValue = True
            End If
            If bDefaultValue Then
                m_iSnapShotInterval = RegLOCALMACHINE.SnapShotInterval
            End If
            Return m_iSnapShotInterval
        End Get
        Set(ByVal Value As Integer)
            m_iSnapShotInterval = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' An empty stored value is accepted; the registry value is used only when the attribute is
    ''' missing or the file cannot be read.
    ''' </summary>
    Property StudentInstallPath() As String
        Get
            Dim sRetval As String = ""
            If ReadAppSetting("StudentInstallPath", sRetval) Then
                m_sStudentInstallPath = sRetval
            Else
                m_sStudentInstallPath = RegLOCALMACHINE.StudentInstallPath
            End If
            Return m_sStudentInstallPath
        End Get
        Set(ByVal Value As String)
            m_sStudentInstallPath = Value
            WriteAppSettings()
        End Set
    End Property
    Friend Property StudentNameSelection() As StudentNameSelectionType
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_STUDENTNAME_SELECTION, sRetval, False) Then
                m_StudentNameSelection = CInt(sRetval)
                ' GetLowerBound(0) is the first index of the array that Enum.GetValues returns,
                ' which is 0. The upper bound is the count of distinct enum values minus one. So
                ' with three distinct values the accepted range is 0..2, and anything else becomes
                ' 0.
                If VerifyIntegerSetting(m_StudentNameSelection, [Enum].GetValues(GetType(StudentNameSelectionType)).GetLowerBound(0), [Enum].GetValues(GetType(StudentNameSelectionType)).Cast(Of Integer).Distinct.Count - 1) = False Then m_StudentNameSelection = 0
            Else
                m_StudentNameSelection = 0
            End If
            Return m_StudentNameSelection
        End Get
        Set(ByVal Value As StudentNameSelectionType)
            m_StudentNameSelection = Value
            WriteAppSettings()
        End Set
    End Property
    Friend Property StudentIdentificationSelection() As StudentIdentificationSelectionType
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_STUDENTIDENT_SELECTION, sRetval, False) Then
                m_StudentIdentificationSelection = CInt(sRetval)
                ' Same bounds rule as StudentNameSelection, applied to
                ' StudentIdentificationSelectionType.
                If VerifyIntegerSetting(m_StudentIdentificationSelection, [Enum].GetValues(GetType(StudentIdentificationSelectionType)).GetLowerBound(0), [Enum].GetValues(GetType(StudentIdentificationSelectionType)).Cast(Of Integer).Distinct.Count - 1) = False Then m_StudentIdentificationSelection = 0
            Else
                m_StudentIdentificationSelection = 0
            End If
            Return m_StudentIdentificationSelection
        End Get
        Set(ByVal Value As StudentIdentificationSelectionType)
            m_StudentIdentificationSelection = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Same accepted range as SnapShotInterval. A value outside it, a missing value or an empty
    ''' value takes the registry interval.
    ''' </summary>
    Property ThumbNailInterval() As Integer
        Get
            Dim bDefaultValue As Boolean
            Dim sRetval As String = ""
            If ReadAppSetting("ThumbnailInterval", sRetval, False) Then
                m_iThumbNailInterval = CInt(sRetval)
                bDefaultValue = Not VerifyIntegerSetting(m_iThumbNailInterval, 5000, 60 * 60 * 1000)
            Else
                bDefaultValue = True
            End If
            If bDefaultValue Then
                m_iThumbNailInterval = RegLOCALMACHINE.ThumbNailInterval
            End If
            Return m_iThumbNailInterval
        End Get
        Set(ByVal Value As Integer)
            m_iThumbNailInterval = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Only 0 and 1 are accepted; otherwise the registry login mode is used.
    ''' </summary>
    Property TutorLoginMode() As Integer
        Get
            Dim bDefaultValue As Boolean
            Dim sRetval As String = ""
            If ReadAppSetting("TutorLoginMode", sRetval, False) Then
                m_iTutLogMode = CInt(sRetval)
                bDefaultValue = Not VerifyIntegerSetting(m_iTutLogMode, 0, 1)
            Else
                bDefaultValue = True
            End If
            If bDefaultValue Then
                m_iTutLogMode = RegLOCALMACHINE.TutorLoginMode
            End If
            Return m_iTutLogMode
        End Get
        Set(ByVal Value As Integer)
            m_iTutLogMode = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' An empty stored path is accepted; the registry value is used only when the attribute is
    ''' missing or the file cannot be read.
    ''' </summary>
    Property TutorConfPath() As String
        Get
            Dim sRetval As String = ""
            If ReadAppSetting("TutorConfPath", sRetval) Then
                m_sTutConfPath = sRetval
            Else
                m_sTutConfPath = RegLOCALMACHINE.TutorConfPath
            End If
            Return m_sTutConfPath
        End Get
        Set(ByVal Value As String)
            m_sTutConfPath = Value
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' The player is resolved once and then cached while non-empty. A stored name equal to
    ''' BRAND.OLD_TUTORPLAYER, ignoring case, is replaced by the default player when a player is
    ''' installed. If nothing usable was stored, the default is filled in for every brand except HP
    ''' when a player is installed. Otherwise the result stays empty and is worked out again on the
    ''' next call.
    ''' </summary>
    Property TutorPlayer() As String
        Get
            Dim sRetval As String = ""
            If m_sTutorPlayer.Length = 0 Then
                If ReadAppSetting(PN_TUTOR_PLAYER, sRetval) Then
                    ' And is not short-circuit, so APPMODEL.TutorPlayerInstalled is evaluated even
                    ' when the names differ.
                    If sRetval.ToUpperInvariant.Equals(BRAND.OLD_TUTORPLAYER.ToUpperInvariant) And APPMODEL.TutorPlayerInstalled Then
                        sRetval = BRAND.DEFAULT_TUTORPLAYER
                    End If
                    m_sTutorPlayer = sRetval
                End If
                If m_sTutorPlayer.Length = 0 AndAlso BRAND.CurrentBrand.BrandID <> BrandPridelio.CurrentBrand.BrandType.HP AndAlso APPMODEL.TutorPlayerInstalled Then
                    m_sTutorPlayer = BRAND.DEFAULT_TUTORPLAYER
                End If
            End If
            Return m_sTutorPlayer
        End Get
        Set(ByVal Value As String)
            m_sTutorPlayer = Value
            WriteAppSettings()
        End Set
    End Property
    Property ViewInfo() As ViewFlag
        Get
            Dim sRetval As String = ""
            If ReadAppSetting(PN_VIEWINFO, sRetval, False) = True Then
                ' A stored number is used as is only when bit &H200000 is set. When that bit is
                ' clear, or the value is missing, the stored number is ignored and the activity
                ' view flags are ORed into whatever the field already holds.
                If (CInt(sRetval) And &H200000) = 0 Then
                    selectAllActivityViewFlags()
                Else
                    m_ViewInfo = CInt(sRetval)
                End If
            Else
                selectAllActivityViewFlags()
            End If
            Return m_ViewInfo
        End Get
        Set(ByVal Value As ViewFlag)
            m_ViewInfo = Value
            ' Every value set through here is saved with ViewInfoIsFirstTime added.
            m_ViewInfo = m_ViewInfo Or ViewFlag.ViewInfoIsFirstTime
            WriteAppSettings()
        End Set
    End Property
    ''' <summary>
    ''' Adds eleven embedded activity view flags and two table flags. It only sets bits and never
    ''' clears them, so any flags already in the field remain.
    ''' </summary>
    Private Sub selectAllActivityViewFlags()
        ' Select all activity view filters for embedded views
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewLaunchCommandEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewMapFSTemplateEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewMapTutorDataEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewMasterInstructionsEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewPollQueryEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewQuizTestEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewSendFromFolderEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewSendingFilesEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewSyncDBEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewVocabActivityEmbedded
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewFileActivityEmbedded
        ' Select all activity view filters for new tables
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewAssessmentTable
        m_ViewInfo = m_ViewInfo Or ViewFlag.ViewFilesActivityTable
    End Sub
    ' Attributes
    ReadOnly Property WritingPossible() As Boolean
        Get
            Return m_bWritingPossible
        End Get
    End Property
    ' Methods
    Public Function AddStreamer(ByVal sServer As String, ByVal sUserName As String, ByVal sPassword As String, ByVal bWriteSettings As Boolean) As Boolean
        ' The attribute table is keyed by Streamer.Properties members, which is what
        ' WriteAppSettings reads. A server already in Streamers is left untouched, so its stored
        ' user name and password are not replaced. With bWriteSettings False nothing is saved and
        ' True is returned, so a caller can add several streamers and write once.
        Dim oAttr As Hashtable = New Hashtable

        oAttr.Item(Streamer.Properties.ServerAddress) = sServer
        oAttr.Item(Streamer.Properties.UserName) = sUserName
        oAttr.Item(Streamer.Properties.Password) = sPassword

        If Not Streamers.ContainsKey(sServer) Then Streamers.Add(sServer, oAttr)
        If bWriteSettings Then
            Return WriteAppSettings()
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns False without writing when the address is unknown. Otherwise it returns the result
    ''' of saving the whole file.
    ''' </summary>
    Public Function DeleteStreamer(ByVal sServer As String) As Boolean
        If Streamers.ContainsKey(sServer) Then
            Streamers.Remove(sServer)
            ' Clearing the selected address keeps the saved SelectedStreamer from pointing at a
            ' server that is no longer listed.
            If sServer.Equals(m_sSelectedStreamerAddress) Then m_sSelectedStreamerAddress = ""
            Return WriteAppSettings()
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Parses the file into a new list, keyed by row index text "0", "1" and so on. Each entry
    ''' holds the address under ServerAddress.ToString, and the user name and password under the
    ''' HTTP property texts. It does not fill the Streamers field, but it does load the selected
    ''' streamer address. SortedList orders string keys as text, so "10" sorts before "2" once there
    ''' are eleven or more rows. Returns Nothing when the file or its Settings table is missing, or
    ''' when a caught exception occurs.
    ''' </summary>
    Friend Function ReadInstalledVideoStreamers() As SortedList
        Dim i As Integer

        Dim sServer As String
        Dim sUser As String
        Dim sPass As String
        Dim oAttr As Hashtable
        Dim oTable As New DataTable
        Dim oStreamerInfo As New SortedList

        Try
            APPLOG.WriteLine("Reading video streamers" & Space(6) & "File: " & Me.m_sAppSettingFilename)
            ' ClearAppDataset in the Finally block still runs after this early return.
            If Not ReadAppDataSet() Then
                APPLOG.WriteLine(Logger.MessageLevel.Minor, "Reading setting failed       Video streamers <- Tutor.Settings file missing or corrupted")
                Return Nothing
            End If
            oTable = m_AppDataSet.Tables.Item("Settings")
            oTable.Locale = System.Globalization.CultureInfo.CurrentCulture

            ' Read Video Streamer properties
            If m_AppDataSet.Tables.Contains(PN_STREAMERS) = True Then
                If m_AppDataSet.Tables.Contains(PN_STREAMERS) AndAlso m_AppDataSet.Tables.Contains(PN_STREAMER) = True Then
                    oTable = m_AppDataSet.Tables.Item(PN_STREAMER)

                    ' Column positions 0, 1 and 2 follow the order in which WriteAppSettings
                    ' writes a Streamer element's attributes: address, user name, password.
                    For i = 0 To oTable.Rows.Count - 1
                        oAttr = New Hashtable
                        sServer = (oTable.Rows.Item(i).Item(0)).ToString
                        sUser = (oTable.Rows.Item(i).Item(1)).ToString
                        sPass = (oTable.Rows.Item(i).Item(2)).ToString
                        oAttr.Item(Streamer.Properties.ServerAddress.ToString) = sServer
                        oAttr.Item(Streamer.HttpTexts.Properties.Username) = sUser
                        oAttr.Item(Streamer.HttpTexts.Properties.Password) = sPass
                        oStreamerInfo.Add(i.ToString, oAttr)
                        ' The log shows the password only as a run of asterisks of the same
                        ' length.
                        APPLOG.WriteLine("   Video streamer found" & Space(6) & _
                                            "Server: " & sServer & Space(2) & _
                                            "UserName: " & sUser & Space(2) & _
                                            "Password: " & "".PadRight(sPass.Length, "*"c))
                    Next
                End If
                ' Only the first row is used; WriteAppSettings writes exactly one SelectedStreamer
                ' element.
                If m_AppDataSet.Tables.Contains(PN_SELECTED_STREAMER) Then
                    oTable = m_AppDataSet.Tables.Item(PN_SELECTED_STREAMER)
                    m_sSelectedStreamerAddress = (oTable.Rows.Item(0).Item(0)).ToString
                End If
            Else
                APPLOG.WriteLine("No saved video streamers found")
            End If

            Return oStreamerInfo
        Catch oEx As IO.FileNotFoundException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As Xml.XmlException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Finally
            ClearAppDataset()
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Copies the five StreamSetupInfo attributes from the first row into oInfo, keyed by the
    ''' integer of each Streamer.Properties member. It relies on the column order WriteAppSettings
    ''' writes: Quality, Size, Norm, Deinterlace, Input. The first empty column ends with False,
    ''' leaving earlier values already placed in oInfo and the kept setup unchanged. When either
    ''' table is absent it still returns True with oInfo as given.
    ''' </summary>
    Public Function ReadVideoStreamerProperties(ByRef oInfo As SortedList) As Boolean

        Dim oTable As New DataTable

        Try
            If Not ReadAppDataSet() Then
                APPLOG.WriteLine(Logger.MessageLevel.Minor, "Reading setting failed       Video streamers properties <- Tutor.Settings file missing or corrupted")
                Return False
            End If
            oTable = m_AppDataSet.Tables.Item("Settings")
            oTable.Locale = System.Globalization.CultureInfo.CurrentCulture
            ' Read Video Streamer properties
            If m_AppDataSet.Tables.Contains(PN_STREAMERS) AndAlso m_AppDataSet.Tables.Contains(PN_STREAMINFO) Then
                oTable = m_AppDataSet.Tables.Item(PN_STREAMINFO)
                ' A StreamSetupInfo element written from an empty setup list has empty attributes,
                ' so it stops here with False.
                If oTable.Rows(0).Item(0).ToString = "" Then
                    Return False
                Else
                    oInfo.Item(CInt(Streamer.Properties.Quality)) = oTable.Rows(0).Item(0).ToString
                End If
                If oTable.Rows(0).Item(1).ToString = "" Then
                    Return False
                Else
                    oInfo.Item(CInt(Streamer.Properties.Size)) = oTable.Rows(0).Item(1).ToString
                End If
                If oTable.Rows(0).Item(2).ToString = "" Then
                    Return False
                Else
                    oInfo.Item(CInt(Streamer.Properties.Norm)) = oTable.Rows(0).Item(2).ToString
                End If
                If oTable.Rows(0).Item(3).ToString = "" Then
                    Return False
                Else
                    oInfo.Item(CInt(Streamer.Properties.Deinterlace)) = oTable.Rows(0).Item(3).ToString
                End If
                If oTable.Rows(0).Item(4).ToString = "" Then
                    Return False
                Else
                    oInfo.Item(CInt(Streamer.Properties.Input)) = oTable.Rows(0).Item(4).ToString
                End If
            End If
            ' Only a reference is kept, so later changes the caller makes to this list are what
            ' the next WriteAppSettings saves.
            m_oStreamSetupInfo = oInfo
            Return True
        Catch oEx As InvalidOperationException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As IO.FileNotFoundException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As Xml.XmlException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Finally
            ClearAppDataset()
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Keeps the caller's list by reference and saves the whole file; the list is read by the
    ''' integer of each Streamer.Properties member.
    ''' </summary>
    Public Function WriteVideoStreamerProperties(ByVal oInfo As SortedList) As Boolean
        m_oStreamSetupInfo = oInfo
        Return WriteAppSettings()
    End Function
    ''' <summary>
    ''' With bAllowEmptySetting False, an attribute that is present but empty counts as missing, so
    ''' callers fall back to their default; for example, ConnectionMode="" gives LAN.
    ''' </summary>
    Private Function ReadAppSetting(ByVal sSetting As String, ByRef sRetval As String, ByVal bAllowEmptySetting As Boolean) As Boolean
        If ReadAppSetting(sSetting, sRetval) Then
            If bAllowEmptySetting Then
                Return True
            Else
                If sRetval.Length = 0 Then
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads from the first row of the Settings table, where each attribute of the Settings element
    ''' is a column. Returns True when the column exists, even if its value is empty. Caught file
    ''' and XML errors are logged and give False, and the DataSet is released in the Finally block
    ''' when SingleRead is on.
    ''' </summary>
    Private Function ReadAppSetting(ByVal sSetting As String, ByRef sRetval As String) As Boolean
        Dim oTable As New DataTable

        If sSetting Is Nothing Then Return False
        Try
            ' Reset before any reading, so a False result from a missing column or an unreadable
            ' file never leaves stale text from the caller.
            sRetval = ""
            If Not ReadAppDataSet() Then
                APPLOG.WriteLine(Logger.MessageLevel.Minor, "Reading setting failed       " & sSetting & " <- Tutor.Settings file missing or corrupted")
                Return False
            End If
            oTable = m_AppDataSet.Tables.Item("Settings")
            oTable.Locale = System.Globalization.CultureInfo.CurrentCulture

            ' Read setting    
            If oTable.Columns.Contains(sSetting) Then
                ' Only row 0 is read, since the file holds a single Settings element.
                sRetval = oTable.Rows(0).Item(sSetting).ToString
                Return True
            Else
                Return False
            End If
        Catch oEx As IO.FileNotFoundException
            APPLOG.WriteLine("Exception in reading setting -> " & sSetting)
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As Xml.XmlException
            APPLOG.WriteLine("Exception in reading setting -> " & sSetting)
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As IO.IOException
            APPLOG.WriteLine("Exception in reading setting -> " & sSetting)
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As UnauthorizedAccessException
            APPLOG.WriteLine("Exception in reading setting -> " & sSetting)
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Finally
            ClearAppDataset()
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Parses the file into m_AppDataSet when none is held. If SingleRead is on and a DataSet is
    ''' still held, the file is read again into it, and ReadXml merges into the existing tables.
    ''' ReadXml exceptions propagate to the caller's catch blocks. The result tells whether a
    ''' Settings table exists, which is every reader's test for a usable file.
    ''' </summary>
    Private Function ReadAppDataSet() As Boolean
        If m_AppDataSet Is Nothing Then
            m_AppDataSet = New DataSet
            m_AppDataSet.Locale = System.Globalization.CultureInfo.CurrentCulture
            m_AppDataSet.ReadXml(Me.m_sAppSettingFilename)
        ElseIf m_bSingleRead Then
            m_AppDataSet.ReadXml(Me.m_sAppSettingFilename)
        End If
        Return m_AppDataSet.Tables.Contains(PN_SETTINGS)
    End Function
    ''' <summary>
    ''' With SingleRead on, this empties and drops the DataSet so the next read parses the file
    ''' again. Otherwise the parsed copy stays held for reuse.
    ''' </summary>
    Private Function ClearAppDataset() As Boolean
        If m_bSingleRead Then
            m_AppDataSet.Clear()
            m_AppDataSet = Nothing
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the whole file from the in-memory fields, overwriting rather than merging. The
    ''' output is UTF-16 XML with one Settings element carrying every setting as an attribute.
    ''' Inside it, a Streamers element holds the stream setup, one Streamer element per entry and
    ''' the selected address. The outcome becomes WritingPossible and the return value, and a
    ''' failure shows a warning when ShowWriteErrors is on.
    ''' </summary>
    Public Function WriteAppSettings() As Boolean

        Dim bRetval As Boolean = False
        Dim sErrMsg As String = ""

        ' The two internet flags live in separate fields as bit 1 and bit 2 and are added here;
        ' both set gives "3", which BlockInternet and BlockBrowsers split again with masks.
        Dim iFlags As Integer = m_iInternetBlocking + m_iBlockBrowsers
        ' Combined the same way in the form the getters test, bit 1 for media files and bit 4 for
        ' CDs; for example, both set gives "5".
        Dim iSource As Integer = m_iStreamTutorMediaFile + m_iStreamTutorCD

        Dim oXmlWriter As Xml.XmlTextWriter = Nothing
        Try
            ' An XmlTextWriter opened on a file name creates or truncates that file at once.
            oXmlWriter = New Xml.XmlTextWriter(m_sAppSettingFilename, System.Text.Encoding.Unicode)
            With oXmlWriter
                ' WriteStartDocument(True) marks the XML declaration as standalone.
                .WriteStartDocument(True)
                With oXmlWriter
                    .Formatting = Xml.Formatting.Indented

                    ' Write new settings
                    .WriteStartElement(PN_SETTINGS)
                    ' Attribute names here must match the names the getters look up, including
                    ' literal ones such as "Culture" and "ThumbnailInterval", because reads find
                    ' values by column name.
                    .WriteAttributeString("Culture", Me.m_sCulture)
                    .WriteAttributeString("TutorConfPath", m_sTutConfPath)
                    .WriteAttributeString("TutorLoginMode", m_iTutLogMode.ToString)
                    .WriteAttributeString(PN_LASTTUTOR, m_sLastTutor)
                    .WriteAttributeString("StudentInstallPath", m_sStudentInstallPath)
                    .WriteAttributeString("ThumbnailInterval", m_iThumbNailInterval.ToString)
                    .WriteAttributeString("SnapShotInterval", m_iSnapShotInterval.ToString)
                    .WriteAttributeString(PN_INSTALLVERSION, Me.m_sInstallVersion)
                    .WriteAttributeString(PN_TUTOR_PLAYER, Me.m_sTutorPlayer)
                    .WriteAttributeString(PN_INTERNETPORTS, Me.m_sInternetPorts)
                    .WriteAttributeString(PN_INTERNETBROWSERS, Me.m_sInternetBrowsers)
                    .WriteAttributeString(PN_INTERNETBLOCKING, iFlags.ToString)
                    .WriteAttributeString(PN_CONNECTIONMODE, CInt(m_iConnectionMode).ToString)
                    ' CInt of a Boolean gives -1 for True, so Boolean settings are stored as "-1"
                    ' or "0".
                    .WriteAttributeString(PN_USEUNICAST, CInt((m_bUseUnicast)).ToString)
                    ' Or is not short-circuit, so all four comparisons run. For these four
                    ' products the chosen audio mode is saved; every other product stores Normal.
                    If APPMODEL.License.ProductID = LicenseProduct.DictateEnglishBasic Or APPMODEL.License.ProductID = LicenseProduct.DictateEnglishPlus _
                        Or APPMODEL.License.ProductID = LicenseProduct.TOFEnglishBasic Or APPMODEL.License.ProductID = LicenseProduct.TOFEnglishPlus Then
                        .WriteAttributeString(PN_AUDIOMODE, m_iAudioMode.ToString)
                    Else
                        .WriteAttributeString(PN_AUDIOMODE, CInt(AudioModeType.Normal).ToString)
                    End If
                    .WriteAttributeString(PN_STUDENTNAME_SELECTION, CInt(m_StudentNameSelection).ToString)
                    .WriteAttributeString(PN_STUDENTIDENT_SELECTION, CInt(m_StudentIdentificationSelection).ToString)
                    .WriteAttributeString(PN_STREAMING_MODE, iSource.ToString)
                    .WriteAttributeString(PN_FILECOLLECT_TYPE, m_iFileCollectType.ToString)
                    .WriteAttributeString(PN_FILELAUNCH_MODE, m_iFileLaunchMode.ToString)
                    .WriteAttributeString(PN_ALWAYS_SHARE, CInt((m_bAlwaysShare)).ToString)
                    .WriteAttributeString(PN_COLLECT_SEPARATE_STEREO, CInt((m_bFileCollectAsSeparateStereo)).ToString)
                    .WriteAttributeString(PN_VIEWINFO, CInt(m_ViewInfo).ToString)
                    .WriteAttributeString(PN_SCREENTRANSFER, CInt(m_iScreenTransfer).ToString)
                    .WriteAttributeString(PN_TTS_PLAYBACKRATE, m_iTTSPlaybackRate.ToString)
                    .WriteAttributeString(PN_TTS_AUTOMATICBOOKMARKS, m_iTTSAutomaticBookmarks.ToString)
                    .WriteAttributeString(PN_TTS_AUTOMATICSUBTITLES, m_iTTSAutomaticSubtitles.ToString)
                    .WriteAttributeString(PN_TTS_VOICE_CLSID, m_sTTSVoiceCLSID)
                    .WriteAttributeString(PN_TTS_AUTOMATICBEEPS, m_iTTSAutomaticBeep.ToString)
                    .WriteAttributeString(PN_TTS_AUTOMATICSILENCE, m_iTTSAutomaticSilence.ToString)
                    .WriteAttributeString(PN_TTS_AUTOMATICSILENCEPERCENTAGE, m_iTTsAutomaticSilencePercentage.ToString)
                    .WriteAttributeString(PN_VAD_ENABLED, CInt((m_bVADEnabled)).ToString)
                    .WriteAttributeString(PN_VAD_SENSITIVITY, m_iVADSensitivity.ToString)
                    .WriteAttributeString(PN_VAD_CUSTOMSETTINGS, CInt((m_bVADCustomSettingsEnabled)).ToString)

                    ' Writing video streamer properties.
                    .WriteStartElement(PN_STREAMERS)
                    ' Only False when Nothing has been stored through WriteVideoStreamerProperties
                    ' or ReadVideoStreamerProperties, since the field starts as an empty list.
                    If m_oStreamSetupInfo IsNot Nothing Then
                        .WriteStartElement(PN_STREAMINFO)
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Quality, CStr(m_oStreamSetupInfo.Item(CInt(Streamer.Properties.Quality))))
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Size, CStr(m_oStreamSetupInfo.Item(CInt(Streamer.Properties.Size))))
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Norm, CStr(m_oStreamSetupInfo.Item(CInt(Streamer.Properties.Norm))))
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Deinterlace, CStr(m_oStreamSetupInfo.Item(CInt(Streamer.Properties.Deinterlace))))
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Input, CStr(m_oStreamSetupInfo.Item(CInt(Streamer.Properties.Input))))
                        .WriteEndElement()
                    End If
                    Dim oAttr As Hashtable
                    ' Streamers is a SortedList keyed by address, so the elements come out in
                    ' address order. Each value must be a Hashtable keyed by Streamer.Properties
                    ' members, as AddStreamer builds it.
                    For Each oAttr In Streamers.Values
                        .WriteStartElement(PN_STREAMER)
                        .WriteAttributeString(PN_ADDRESS, oAttr.Item(Streamer.Properties.ServerAddress))
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Username, oAttr.Item(Streamer.Properties.UserName))
                        .WriteAttributeString(Streamer.HttpTexts.Properties.Password, oAttr.Item(Streamer.Properties.Password))
                        .WriteEndElement()
                    Next
                    .WriteStartElement(PN_SELECTED_STREAMER)
                    .WriteAttributeString(PN_ADDRESS, m_sSelectedStreamerAddress)
                    .WriteEndElement()

                    ' The first close ends Streamers and the second ends Settings.
                    .WriteEndElement() ' <-- This overrides the potential /> that WriteAttributeString may have entered
                    .WriteEndElement() ' <-- This overrides the potential /> that WriteAttributeString may have entered
                    .WriteEndDocument()
                    .Close()
                    bRetval = True
                End With
            End With
        Catch oEx As IO.FileNotFoundException
            sErrMsg = oEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As Xml.XmlException
            sErrMsg = oEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As IO.IOException
            sErrMsg = oEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As UnauthorizedAccessException
            sErrMsg = LOCAL.Text("CTF_DLG_APPDIR_ERR_7", "Current user does not have writing privileges to the application settings file.")
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Finally
            ' The writer is closed here only on failure, because the success path has already
            ' closed it.
            If Not bRetval AndAlso oXmlWriter IsNot Nothing Then oXmlWriter.Close()
        End Try
        ' Called after success and failure alike.
        SetFullFileAccessToEveryone(m_sAppSettingFilename)

        If m_bShowWriteErrors = True And bRetval = False Then
            MessageBox.Show(LOCAL.Text("CTF_DLG_APPDIR_ERR_2", "Exception when saving the application settings file.") & vbNewLine & vbNewLine & _
                            LOCAL.Text("CTF_DLG_FILE", "File: ") & "  " & m_sAppSettingFilename & vbNewLine & _
                            LOCAL.Text("CTF_DLG_EXCEPTION", "Exception:") & "  " & sErrMsg, _
                            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End If
        ' Because this takes the outcome of the latest write, a successful write can raise
        ' WritingPossible back to True after a failed check.
        m_bWritingPossible = bRetval
        Return bRetval
    End Function
    ''' <summary>
    ''' An inclusive range check that logs the rejected value and both bounds. For example, (5, 0,
    ''' 3) logs and returns False, while (3, 0, 3) returns True. It is Shared, so it can be called
    ''' without an instance.
    ''' </summary>
    Public Shared Function VerifyIntegerSetting(ByVal iValue As Integer, ByVal iMinValue As Integer, ByVal iMaxValue As Integer) As Boolean
        If iValue >= iMinValue And iValue <= iMaxValue Then
            Return True
        Else
            APPLOG.WriteLine("                             Value is out of range: " & iValue.ToString & "  Min: " & iMinValue.ToString & "  Max: " & iMaxValue.ToString)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Creates the folder built by Initialize when it is absent and returns True. Caught access or
    ''' IO errors are logged and mark writing as impossible.
    ''' </summary>
    Public Function VerifySettingsFolder() As Boolean
        Dim oDi As System.IO.DirectoryInfo

        Try
            oDi = New System.IO.DirectoryInfo(m_sFolder)
            If oDi.Exists = False Then
                ' Settings folder does not exist -> Create it
                APPLOG.WriteLine("Settings folder does not exist -> Creating   " & m_sFolder)
                oDi.Create()
            End If
            Return True
        Catch oEx As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As IO.FileNotFoundException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As IO.IOException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        End Try
        m_bWritingPossible = False
        Return False
    End Function
    ''' <summary>
    ''' When the file is missing, True means a default file may be created. That happens only when
    ''' the current user's ClientUpdateRequest value is -1, which is reset to 0 here so a later call
    ''' returns False. An existing file passes when it parses and holds a Settings table. Only
    ''' caught exceptions mark writing as impossible; the plain False results leave WritingPossible
    ''' unchanged.
    ''' </summary>
    Public Function VerifySettingsFile() As Boolean
        Dim oFI As System.IO.FileInfo
        Dim oDs As DataSet

        Try
            oFI = New System.IO.FileInfo(m_sAppSettingFilename)
            If oFI.Exists = False Then
                ' There does not exist an settings file -> check if we should create a default one.
                If RegCURRENTUSER.ClientUpdateRequest = -1 Then ' Create a default settings file.
                    RegCURRENTUSER.ClientUpdateRequest = 0
                    Return True
                Else
                    Return False
                End If
            Else
                ' Parsed into a local DataSet, independent of the cached one and of SingleRead.
                oDs = New DataSet
                oDs.Locale = System.Globalization.CultureInfo.CurrentCulture
                oDs.ReadXml(m_sAppSettingFilename)
                If oDs.Tables.Contains("Settings") = False Then
                    APPLOG.WriteLine(Logger.MessageLevel.Minor, "No settings table found in Settings file: " & m_sAppSettingFilename)
                    Return False
                Else
                    Return True
                End If
            End If

        Catch oEx As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As IO.FileNotFoundException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As Xml.XmlException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        End Try
        m_bWritingPossible = False
        Return False
    End Function
    ''' <summary>
    ''' Checks if the Tutor Settings folder is writable.  If not it's typically because current user was not root.
    ''' </summary>
    ''' <remarks>
    '''     <list type="bullet">
    '''         <listheader>Steps in function</listheader>  
    '''         <item>Get Settings folder path.</item>
    '''         <item>Write a text file to folder.</item>
    '''         <item>Return true.</item>
    '''     </list>
    ''' </remarks>
    Public Function IsSettingsFolderWritable(ByRef bUnauthorizedAccessException As Boolean, ByRef sExc As String) As Boolean
        ' Get Settings folder path.
        Dim sFolder As String = Me.m_sFolder
        ' A folder not yet set by Initialize counts as not writable, and neither ByRef output is
        ' touched.
        If sFolder Is Nothing Then Return False
        If sFolder.Length = 0 Then Return False

        ' Write a text file to folder.
        Dim sTestFile As String = sFolder & System.IO.Path.DirectorySeparatorChar & "WriteTest.txt"
        ' The test file holds its own path and is deleted straight away, so a file of the same
        ' name already in the folder is overwritten and then removed. The ByRef outputs are
        ' assigned only on failure, so callers should initialize them.
        Try
            Dim sw As New System.IO.StreamWriter(sTestFile)
            sw.Write(sTestFile)
            sw.Close()
            System.IO.File.Delete(sTestFile)

            ' Return true.
            Return True
        Catch oEx As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
            ' This flag lets callers tell a permission problem from other failures. Both failure
            ' paths record the message and mark writing as impossible.
            bUnauthorizedAccessException = True
            sExc = oEx.Message
        Catch oEx As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
            sExc = oEx.Message
        End Try
        m_bWritingPossible = False
        Return False
    End Function
    ''' <summary>
    ''' An existing file is copied to "Tutor.Settings_Corrupted " in the same folder, overwriting
    ''' any earlier copy, and then deleted. Returns True and sets CreatedNewSettingsFile even when
    ''' no file existed, so InternetPorts then uses the brand default. The next WriteAppSettings
    ''' creates the new file.
    ''' </summary>
    Public Function ClearSettingsFile() As Boolean
        Dim oFI As New System.IO.FileInfo(m_sAppSettingFilename)
        Try
            If oFI.Exists Then
                ' If settings file exists -> copy existing file and then delete
                oFI.CopyTo(oFI.Directory.FullName & System.IO.Path.DirectorySeparatorChar & "Tutor.Settings_Corrupted ", True)
                oFI.Delete()
            End If
            m_bCreatedNewSettingsFile = True
            Return True
        Catch oEx As IO.IOException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As Security.SecurityException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        Catch oEx As ArgumentException
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Crypt todays date. Returns the current date in a checked and crypted format, which is meant to be used when track the date of the installation/check.
    ''' </summary>
    ''' <returns>A boolean value to indicate success</returns>
    Public Shared Function CryptThisDate(ByRef sCheckResult As String) As Boolean
        ' Gets today's date text from TOFToday and passes it to TOFEncryptString. The result is
        ' accepted only when the error code is 0 and the output is non-empty. On failure
        ' sCheckResult keeps its previous value and the code is logged.
        Dim sTodaysDate As String = ""
        Dim sTodaysDateChecked As String = ""
        Dim iErrNr As Integer
        Call TOFToday(sTodaysDate)

        iErrNr = TOFEncryptString(sTodaysDate, sTodaysDateChecked)
        If iErrNr = 0 And sTodaysDateChecked.Length > 0 Then
            sCheckResult = sTodaysDateChecked
            Return True
        Else
            APPLOG.WriteLine(Logger.MessageLevel.Minor, "Crypting installation date failed.  Code: " & iErrNr.ToString)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Saving todays date in a check format to applicaiton settings.
    ''' </summary>
    ''' <returns>A boolean value to indicate success.</returns>
    Public Function WriteInstallationDateInCrytedFormat() As Boolean
        ' Stores the encrypted date in m_sCheckResult and rewrites the settings file, returning
        ' the write result. When encryption fails nothing is written and the function returns
        ' False, the Boolean default.
        Dim sCryptCheckResult As String = ""
        If CryptThisDate(sCryptCheckResult) Then
            m_sCheckResult = sCryptCheckResult
            Return WriteAppSettings()
        End If
    End Function
    ' Constructors
    Public Sub New()
        ' Streamers must exist before AddStreamer, DeleteStreamer or WriteAppSettings use it. The
        ' file paths still need Initialize.
        Streamers = New SortedList
    End Sub
End Class
