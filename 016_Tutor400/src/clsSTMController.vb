' Holds the shared state of a partial controller class that works with an STM.StateManager: its
' connection status, classroom and corridor objects, forms, media player, timer and background
' worker, along with the string keys used as property names. Most event sources are declared
' WithEvents, so any Handles clause in this partial class is attached whenever one of these fields
' is assigned and detached when it is replaced or cleared. Each flag, counter and property bag
' here starts from the default set in its declaration. The class implements IDisposable, so owners
' are expected to call Dispose once they are finished with it.
Partial Public Class clsSTMController
    Implements IDisposable

#Region " Definitions "

    ' New sets from Property Names *****************************************************************
    Private m_bCorridorHidden As Boolean = True
    ''' <summary>
    ''' Unlike m_bCorridorHidden, which starts True, these flags start False.
    ''' </summary>
    Private m_bCorridorLocated As Boolean
    Private m_bMixerDisabled As Boolean
    Private m_bRemoveClassroom As Boolean
    Private m_bSessionsReady As Boolean
    Private m_bSTMInitialized As Boolean

    ''' <summary>
    ''' This is a general-purpose result flag at class level, so its value carries over from one
    ''' method call to the next.
    ''' </summary>
    Private bOK As Boolean
    Private m_bAllCallOn As Boolean
    Private m_bSharedIntercomEnabled As Boolean
    Private m_bSomeoneHasPhoneSystem As Boolean
    Private m_iMonitorInputLine As Integer
    ''' <summary>
    ''' These two strings start empty rather than Nothing, so string methods can be called on them
    ''' at once; m_sContext, m_sServer and m_sStreamGUIName start as Nothing.
    ''' </summary>
    Private m_sRequestedBasicLicenseText As String = ""
    Private m_sRequestedSWID As String = ""
    Private m_iLicenseTimeOutInterval As Integer
    Private m_sContext As String
    Private m_sServer As String
    Private m_sStreamGUIName As String

    Private m_oSnapShotSize As System.Drawing.Size
    ''' <summary>
    ''' The recording line starts as StudyAudioDevice.Unknown, not a real device.
    ''' </summary>
    Private m_oCurrentMixerRecordingLine As MixerControl.StudyAudioDevice = MixerControl.StudyAudioDevice.Unknown
    Private m_iMaxFileTransferRate As Integer = 0
    ''' <summary>
    ''' Both counts start above zero (15 and 1), so a division or loop that uses them before any
    ''' assignment does not see zero.
    ''' </summary>
    Private m_iCollectSimuCount As Integer = 15
    Private m_iNumberOfCollectingStudents As Integer = 1
    ''' <summary>
    ''' These are mutable Private fields, not Const, so code in the class can change them at run
    ''' time.
    ''' </summary>
    Private MIXERLINE_ERR As Integer = -1
    Private SOFTWAREID_MULTIPLIER As Integer = 1000000
    ''' <summary>
    ''' These stream keys are Public fields, not constants, so any caller holding the controller can
    ''' reassign them.
    ''' </summary>
    Public STREAM_NEWLIVESTREAM As String = "NewLiveStream"
    Public STREAM_JOINSTREAM As String = "JoinStream"
    Public STREAM_GUINAME As String = "GUIName"

    Private WithEvents fCorridor As frmCorridor
    Private WithEvents fMarkerTool As frmMarkerTool
    Private WithEvents fScreenView As frmScreenView
    Private WithEvents fLicErr As frmLicenseErrrorDialog
    Private WithEvents fSelectProd As frmProductSelection
    Private WithEvents fLicNotAct As frmLicenseNotActivated

    ''' <summary>
    ''' The screen view starts at x = -100, left of the origin, with a zero size until real values
    ''' are stored.
    ''' </summary>
    Private m_ScreenViewLocation As New Point(-100, 0)
    Private m_ScreenViewSize As New Size(0, 0)

    Private WithEvents MyVisualPlayer As New VisualPlayer.CVisualPlayer

    ''' <summary>
    ''' A non-generic SortedList keeps its keys in sorted order, and calling Add with a key it
    ''' already holds throws ArgumentException.
    ''' </summary>
    Private PostponedStudents As New SortedList

    Private WithEvents m_oModel As clsAppModel

    Private m_STM As STM.StateManager
    ''' <summary>
    ''' CLSCompliant(False) lets these Public fields expose the STM interface type without a CLS
    ''' compliance warning.
    ''' </summary>
    <CLSCompliant(False)> Public m_Classroom As STM.Objects.IClassRoom
    <CLSCompliant(False)> Public m_Corridor As STM.Objects.IClassRoom
    ''' <summary>
    ''' CorridorStudents is public and mutable, and it follows the same unique-key rule as
    ''' PostponedStudents.
    ''' </summary>
    Public CorridorStudents As New SortedList

    'STM 3.1
    Private STMServer_VersionInfo As STM.Events.IVersionInfo
    'STM 3.1

    Private WithEvents m_iSTM As STM.Events.IStateManagerEvents
    ''' <summary>
    ''' Each STM event interface has its own WithEvents field, so its handlers are only live after
    ''' that field has been assigned.
    ''' </summary>
    Private WithEvents m_iCommon As STM.Events.ICommonEvents
    Private WithEvents m_iScreen As STM.Events.IScreenEvents
    Private WithEvents m_iAudio As STM.Events.IAudioEvents
    Private WithEvents m_iMixer As STM.Events.IMixerEvents
    Private WithEvents m_iPlayer As STM.Events.IPlayerEvents
    Private WithEvents m_iStreamer As STM.Events.IStreamerEvents
    Private WithEvents m_iMarker As STM.Events.IMarkerEvents
    Private WithEvents m_iFileOp As STM.Events.IFileEvents
    Private WithEvents m_iWorkStation As STM.Events.IWorkstationEvents

    ''' <summary>
    ''' The three property bags start as Nothing, so code must check them before reading them.
    ''' </summary>
    Private m_bagFile As STM.Objects.PropertyBag = Nothing
    Private m_bagAudio As STM.Objects.PropertyBag = Nothing
    Private m_bagScreen As STM.Objects.PropertyBag = Nothing

    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler may touch forms directly,
    ''' but it only fires once it is enabled.
    ''' </summary>
    Private WithEvents tmrLicenseTimeOut As New System.Windows.Forms.Timer

#Region " FileTransfer and ShareFolders "

    ''' <summary>
    ''' The string added to the session folder identifier in order to create the server-side share into which session files are transferred,
    ''' i.e. the desktop share of the PC to which this tutor is connected.
    ''' </summary>
    Friend Const SESSION_FILES_SHARE_NAME_PREFIX As String = "Share_"

    ''' <summary>
    ''' This equals SESSION_FILES_SHARE_NAME_PREFIX followed by "COLLECT", so it is the prefixed
    ''' share name for the identifier COLLECT.
    ''' </summary>
    Friend Const SESSION_FILES_SHARE_COLLECT As String = "Share_COLLECT"

    Friend Const SHARE_HOMEWORK_COLLECT As String = "Share_HomeworkCollect"

    ''' <summary>
    ''' These three share names have no prefix, unlike the Share_ names above.
    ''' </summary>
    Friend Const SHARE_CLASSROOM_FILES As String = "ClassroomFiles"

    Friend Const SHARE_SESSION_FILES As String = "SessionFiles"

    Friend Const SHARE_USER_FILES As String = "UserFiles"

#End Region

#Region " Tablet Input "
    ''' <summary>
    ''' This is the service name of the Windows tablet input service.
    ''' </summary>
    Private Const TABLETINPUT_SERVICENAME As String = "TabletInputService"
#End Region

#Region " Transcribi "
    ''' <summary>
    ''' A Dim at class level is Private, so both strings are visible only inside this class and
    ''' start as Nothing.
    ''' </summary>
    Dim m_strContentKeysClassroom As String = Nothing
    Dim m_strContentKeysLocal As String = Nothing
#End Region

#Region " Collect Simultaneous Sessions "
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a thread-pool thread and raises RunWorkerCompleted through
    ''' the captured synchronization context, so DoWork must not touch forms directly.
    ''' </summary>
    Private WithEvents workerSessionFiles As New System.ComponentModel.BackgroundWorker
#End Region

    ''' <summary>
    ''' The controller starts in the Disconnected state.
    ''' </summary>
    Private m_ConnectionStatus As ConnectionStatus = ConnectionStatus.Disconnected

#End Region

#Region " Ports Blocked "

    Public HelperSendAndRun As Boolean 'Parameter to Brand.ini "ForceHelperSendAndRun"

    ''' <summary>
    ''' This stays Nothing until it is assigned.
    ''' </summary>
    Friend m_PollQuery As PollQuery.Client

#End Region

#Region " Thin client XML Properties "

    ''' <summary>
    ''' These are the integer values of the two ports-blocked states, 1 for blocked and 0 for not
    ''' blocked.
    ''' </summary>
    Friend Const PORTS_BLOCKED As Integer = 1
    Friend Const PORTS_NOT_BLOCKED As Integer = 0

    Friend Const PN_AUDIO_ACTIVITY_SOURCE As String = "ActivitySource"
    Friend Const PN_AUDIO_MICSOURCE As String = "MicSource"
    Friend Const PN_ACTIVITY_ID As String = "activity_id"
    Friend Const PN_ACTIVITY_NAME As String = "activity_name"
    Friend Const PN_CHAT_ENABLED As String = "chat_enabled"
    Friend Const PN_CHAT_CONTENTS As String = "chat_contents"
    Friend Const PN_FEEDBACK_ENABLED As String = "feedback_enabled"
    Friend Const PN_IS_HIDDEN As String = "is_hidden"
    Friend Const PN_USER_FOLLOW_STATUS As String = "follow_status"
    Friend Const PN_NAME As String = "name"
    Friend Const PN_TUTOR As String = "tutor"
    Friend Const PN_USER_TYPE As String = "user_type"
    Friend Const PN_VER_MAJOR As String = "version/major"
    Friend Const PN_VER_MINOR As String = "version/minor"
    Friend Const PN_VER_BUILD As String = "version/build"
    Friend Const PN_LABEL As String = "label"
    Friend Const PN_CLASSROOM_POS As String = "classroom_position"
    Friend Const PN_HELP_STATUS As String = "help_status"
    Friend Const PN_FOLDER As String = "folder"
    Friend Const PN_FOLDER_LOCALPATH As String = "folder/local_path"

    ' PLAYER and PlayerFile - Player related properties
    Friend Const PN_PLAYER_LOCKED As String = "player_locked"
    ''' <summary>
    ''' The slash-separated names form a path, so every player value sits under the "player" node
    ''' and file values sit one level deeper under "player/file".
    ''' </summary>
    Friend Const PN_PLAYER_STATE As String = "player/state"
    Friend Const PN_PLAYER_FILE_POSTCOMMAND As String = "player/file/post_command"
    Friend Const PN_PLAYER_FILEINFO As String = "player/file/fileinfo"
    Friend Const PN_PLAYER_FILEOPEN_STATUS As String = "player/file/open"
    Friend Const PN_PLAYER_FILE_STATE As String = "player/file/state"
    Friend Const PN_PLAYER_POS As String = "player/position"
    Friend Const PN_PLAYER_PRGTRCK As String = "player/prgtrack"
    Friend Const PN_PLAYER_ERRORCODE As String = "player/error/errorcode"
    Friend Const PN_PLAYER_ERRORTEXT As String = "player/error/errortext"

    ' Workstations modulesinfo
    Friend Const PN_MODULEINFO As String = "moduleinfo"

    ' Workstations productid
    Friend Const PN_PRODUCTID As String = "product_id"
    Friend Const PN_LIC_REQUIRED As String = "license_required"

    Friend Const PN_TEST_RESPONSE As String = "test/response"

    ' The property node name which returns the ID of the current monitor input line.
    Friend Const PN_MIXER_MONITORINPUT As String = "mixer/monitor_input"

    ''' <summary>
    ''' These two constants have no As clause, so they take the String type of their initializer.
    ''' </summary>
    Friend Const PN_MIXER_MIC_RVOLUME = "mixer/microphoneRvolume"
    Friend Const PN_MIXER_WAVEOUT_RVOLUME = "mixer/waveoutmixRvolume"
    Friend Const PN_MIXER_RECORDINGLINE As String = "mixer/selectedRline"

    Friend Const PN_UI_CHAT As String = "UserInterface/Chat"

    Friend Const PN_STUD_UPD_FULLNAME As String = "StudentUpdateFullname"
    Friend Const PN_STUD_UPD_ARGUMENTS As String = "StudentUpdateArguments"

    Friend Const PN_LAYOUTNAME As String = "class_layoutname"
    Friend Const PN_AVAILABLE As String = "classroom/selectable"
    Friend Const PN_WANTEDCLASS As String = "classroom/wantToJoin"

    ''' <summary>
    ''' This is a field rather than a constant, and it stays Nothing until it is assigned.
    ''' </summary>
    Friend PN_NET_DISABLED As String

    ' Poll requested
    Private Const PN_POLLQUERY As String = "PollQuery"

    ' Screen viewer property names
    Friend Const PN_SCREENTR_FULLSCREEN As String = "ScreenFullScreen"
    Friend Const PN_SCREENTR_STAYONTOP As String = "ScreenStayOnTop"

    Friend Const PN_SHARE_CLASSROOM As String = "ShareName/classroom"
    Friend Const PN_SHARE_SESSION As String = "ShareName/session"
    Friend Const PN_SHARE_USER As String = "ShareName/user"

    ' Collect tutorsession Audio Options
    Friend Const PN_PLAYER_COL_SEPARATE_STEREO As String = "player/collect/separateasstereo"
    ''' <summary>
    ''' The collect options are grouped under "player/collect", beside the "player/file" names
    ''' above.
    ''' </summary>
    Friend Const PN_PLAYER_COL_FILEINFO As String = "player/collect/fileinfo"
    Friend Const PN_PLAYER_COL_SAVETYPE As String = "player/collect/savetype"
    Friend Const PN_PLAYER_COL_COMMAND As String = "player/collect/command"
    Friend Const PN_PLAYER_COL_STATUS As String = "player/collect/status"
    Friend Const PN_PLAYER_COL_EXCEPTION As String = "player/collect/exception"
    Friend Const PN_WEBCLIENT_NAME As String = "Xml/WebClient/Fullname"

    ' Workstation property names
    Friend Const PN_HOMEWORK As String = "Homework"

    ''' <summary>
    ''' This name is Private and must be used exactly as spelled here, since the string itself is
    ''' the key.
    ''' </summary>
    Private Const PN_HANDOUT_REQUESTED As String = "Workstation/Reguested_HandoutFiles"

    ' Server to client property names
    Friend Const PN_INITIATEVIEW As String = "InitiateView"
    ''' <summary>
    ''' Message names nest, so "Message/User/Text" and "Message/User/Command" both sit under
    ''' "Message/User", which sits under "Message".
    ''' </summary>
    Friend Const PN_MESSAGE As String = "Message"
    Friend Const PN_MESSAGE_USER As String = "Message/User"
    Friend Const PN_MESSAGE_USER_TEXT As String = "Message/User/Text"
    Friend Const PN_MESSAGE_USER_CMD As String = "Message/User/Command"
    Friend Const PN_MESSAGE_TUTOR As String = "Message/Tutor"
    Friend Const PN_MESSAGE_TUTOR_TEXT As String = "Message/Tutor/Text"
    Friend Const PN_MESSAGE_TUTOR_CMD As String = "Message/Tutor/Command"
    Friend Const PN_MESSAGE_TUTOR_SHOWTIME As String = "Message/Tutor/ShowTime"
    Friend Const PN_MESSAGE_TUTOR_ID As String = "Message/Tutor/ID"
    ''' <summary>
    ''' The APExam values are child nodes of "Activities/APExam".
    ''' </summary>
    Friend Const PN_ACT_APTEST As String = "Activities/APExam"
    Friend Const PN_ACT_APTEST_DIGITS As String = "Activities/APExam/DigitCount"
    Friend Const PN_ACT_APTEST_MSG As String = "Activities/APExam/Message"
    Friend Const PN_ACT_APTEST_USERID As String = "Activities/APExam/UserID"

    Friend Const PN_SESSION_STATE As String = "SessionState"
    Friend Const PN_SCREEN_SOURCE As String = "ScreenSource"
    Friend Const PN_SOUNDWIZ_CONTENT As String = "SoundWizard/Content"
    Friend Const PN_TEMPFILES_CLEARED As String = "TempFiles/Cleared"

    ' Log files collect
    Friend Const PN_LOGFILES_STATE As String = "LogfilesCollect/State"
    ''' <summary>
    ''' The state and exception names share the "LogfilesCollect" node.
    ''' </summary>
    Friend Const PN_LOGFILES_EXCEPTION As String = "LogfilesCollect/Exception"

    ' Text-to-speech properties.
    Friend Const PN_TTS_SPEECHRATE As String = "Text-to-speech/SpeechRate"
    ''' <summary>
    ''' All text-to-speech settings share the "Text-to-speech" prefix, including the hyphens in it.
    ''' </summary>
    Friend Const PN_TTS_BOOKMARKS As String = "Text-to-speech/AutomaticBookmarks"
    Friend Const PN_TTS_SUBTITLES As String = "Text-to-speech/AutomaticSubtitles"
    Friend Const PN_TTS_VOICE As String = "Text-to-speech/Voice"
    Friend Const PN_TTS_BEEP_PROPERTY As String = "Text-to-speech/Beep"
    Friend Const PN_TTS_SILENCE_PROPERTY As String = "Text-to-speech/Silence"
    Friend Const PN_TTS_SILENCE_FACTOR_PROPERTY As String = "Text-to-speech/SilenceFactor"

    ' Speech pronunciation checking
    Friend Const PN_PRONOUNCE_CLIENTFEATURE As String = "Pronounce/ClientFeature"
    ''' <summary>
    ''' The pronunciation license name and holder sit beside the client feature under "Pronounce".
    ''' </summary>
    Friend Const PN_PRONOUNCE_LIC_NAME As String = "Pronounce/LicenseName"
    Friend Const PN_PRONOUNCE_LIC_HOLDER As String = "Pronounce/LicenseHolder"

#End Region

End Class
