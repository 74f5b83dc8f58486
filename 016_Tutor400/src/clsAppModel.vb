Imports BrandPridelio.TutorCommon

''' <summary>
''' The application's state and event hub (APPMODEL). Views and controllers read and set its
''' properties; a property whose change other parts follow raises its Changed event from the
''' setter. InitializeAppView runs the whole start and the message loop.
''' </summary>
Public Class clsAppModel
    Implements IDisposable

#Region " Events "
    Public Event AboutViewChanged()
    Public Event ActiveSessionChanged(ByVal oldSes As clsSession, ByVal newSes As clsSession)
    Public Event AutomonitorStateChanged()
    Public Event ChatGroupChanged()
    Public Event HomeWorkTargetChanged(ByVal oNewTarget As Object)
    Public Event BlockAppTargetChanged(ByVal oNewTarget As Object)
    Public Event ConnectionChanged(ByVal bConnected As Boolean)
    Public Event FeedbackEnabledChanged(ByVal bEnabled As Boolean)
    Public Event IconAlignViewChanged(ByVal bVisible As Boolean)
    Public Event MessageReceiverChanged()
    Public Event MonitoredStudentChanged()
    Public Event MonitoredUsersChanged()
    Public Event PreferenciesViewChanged()
    Public Event SelectedStudentChanged()
    Public Event SessionFilesPathChanged(ByVal sPath As String)
    Public Event SessionFilesTargetChanged()
    Public Event SplashScreenViewChanged()
    Public Event StudentAlignmentModeChanged(ByVal Mode As AlignmentMode)
    Public Event StudentSelectionAreaChanged()
    Public Event StudentSelectionStateChanged()
    Public Event StudentThumbNailStateChanged(ByVal bVisible As Boolean)
    Public Event ShutdownTargetChanged()
    Public Event UpdateSWStateChanged(ByVal bVisible As Boolean)
    Public Event FilePrgTargetChanged()
    Public Event ThumbnailWindowChanged(ByVal Value As Boolean)
    Public Event ClassroomAvailable(ByVal a_Classroom As STM.Objects.IClassRoom)
    Public Event SessionsAvailable(ByVal a_Available As Boolean)
    Public Event STSSessionChanged(ByVal a_pSession As STM.Objects.ISession, ByVal a_StateOperation As STM.Enums.StateOperation)
    Public Event ClassRoomBordersChanged()
    Public Event ClassNameChanged()
    Public Event ModuleInfoChanged()
#End Region

#Region " Members "
    Private m_bAboutView As Boolean
    Private m_oActiveSession As clsSession
    Private m_bAutomonitorView As Boolean
    Private m_oChatGroup As Object
    Private m_oHomeWorkTarget As Object
    Private m_oBlockAppTarget As Object
    Private m_bConnected As Boolean
    Private m_bFeedbackEnabled As Boolean
    Private m_bIconAlignView As Boolean
    Private m_iModuleInfo As Integer
    Private m_oMessageReceiver As Object
    Private m_oMonitoredStudent As clsUser
    Private m_oMonitoredUsers As SortedList
    Private m_bPreferenciesView As Boolean
    Private m_oSelectedStudent As clsUser
    Private m_sSessionFilesPath As String = ""
    Private m_oSessionFilesTarget As Object
    Private m_bSplashScreenView As Boolean
    Private m_StudentAlignmentMode As AlignmentMode = AlignmentMode.None
    Private m_oStudentSelectionArea As clsRectangleArea
    Private m_StudentSelectionState As StudSelectionState = StudSelectionState.None
    Private m_bThumbNailView As Boolean
    Private m_oShutDownTarget As Object
    Private m_bUpdateSWView As Boolean
    Private m_oFilePrgTarget As Object
    Private m_bThumbnailWindow As Boolean
    Private m_bAreSessionsAvailable As Boolean
    Private m_oClassRoomBorders As New clsRectangleArea
    Private m_sClassName As String = ""
    Private m_bOwnExceptionHandling As Boolean
#End Region

#Region " Start and end "

    ''' <summary>
    ''' Creates the controller, lays the main window out with its classroom controls, initializes
    ''' the state manager, builds the sessions and their tabs, lets the tutor log in (or takes the
    ''' anonymous tutor), fills students and activities, connects and then runs the message loop
    ''' until the main window closes. A failed state manager start or connect ends the start here.
    ''' </summary>
    Public Sub InitializeAppView()
        Controller = New clsAppController With {.Model = Me, .View = APPVIEW}
        APPVIEW.AppResize(WinState, False)
        ClassroomControls = New clsClassroomControlsModel
        ClassroomControls.Initialize()

        Dim oView As Form = APPVIEW
        If Not MySTM.Initialize(oView) Then
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Initializing Statemanager failed -> Exiting")
            Return
        End If
        Controller.PopulateSessions()
        APPVIEW.SesTabView = New clsSesTabsView With {.Model = Me}
        APPVIEW.SesTabView.Initialize(New Point(Sessions.Values(0).View.Size.Width + 9, 12))

        If TutorLoginMode = TutorLoginModeType.Forced OrElse SelectTutorAtStartup Then
            CloseWaitScreen()
            Using fLogin As New frmTutorLogin(frmTutorLogin.ShowMode.Login)
                fLogin.ShowDialog()
            End Using
        Else
            AnonymousTutor = True
            TutorPreference.Name = LOCAL.Text("LOGIN_ANONYMOUS", "Anonymous")
            TutorPreference.ClassDirectory = ClassDirectoryForAnonymousTutor
            ClassFileType = ClassFileType.Unknown
            ClassName = ""
        End If
        If AnonymousTutor Then
            ' A missing tutor file on a fresh machine is created with the defaults.
            Dim sTutorFile As String = TutorConfPath & IO.Path.DirectorySeparatorChar & BRAND.ANONYMOUS_TUTOR_TUTORFILE
            If IO.File.Exists(sTutorFile) Then ReadTutorConfigFile(sTutorFile) Else WriteTutorConfigFile(sTutorFile)
        End If
        ' The tutor's language is known now: every view takes its texts.
        Controller.CultureChanged()

        clsAppController.PopulateStudents()
        ' The lists offer the product's activities once the licence's module check takes them
        ' (ACTIVITIES.TakeProductActivities); till then the sessions hold the catalogue's default.
        Controller.PopulateActivities(ACTIVITIES.Items, False)
        If Not Sessions.ContainsKey(ActiveSessionID) Then ActiveSessionID = "0"
        ActiveSession = Sessions(ActiveSessionID)

        If Not MySTM.Connect() Then
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Connecting to Statemanager failed -> Exiting")
            Return
        End If
        ApplicationReadyToRocknRoll = True
        Application.Run(APPVIEW)
    End Sub

    ''' <summary>
    ''' Called by the state manager controller once the tutor owns the classroom.
    ''' </summary>
    Friend Sub RaiseClassroomAvailable(ByVal a_Classroom As STM.Objects.IClassRoom)
        RaiseEvent ClassroomAvailable(a_Classroom)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Controller IsNot Nothing Then Controller.Dispose()
        If ClassroomControls IsNot Nothing Then ClassroomControls.Dispose()
        For Each oSes As clsSession In Sessions.Values
            oSes.Dispose()
        Next
        Sessions.Clear()
    End Sub

#End Region

#Region " Objects "
    Public Property Controller As clsAppController
    Public Property View As frmAppView
    Public Property ClassroomControls As clsClassroomControlsModel
    Public Property License As New clsLicense
    Public Property TutorPreference As New clsTutorPreferencies
    ''' <summary>Keyed by session ID "0" to "5".</summary>
    Public Property Sessions As New SortedList(Of String, clsSession)
    ''' <summary>Every student icon of the classroom, keyed by its ID.</summary>
    Public Property UsersList As New SortedList(Of String, clsUser)
    Public Property Groups As New SortedList(Of String, clsGroup)
    ''' <summary>"domain:wsid" of students excluded from the class, with their IDs.</summary>
    Public Property ExcludedStudents As New SortedList
    ''' <summary>Stream servers that answered, keyed by IP.</summary>
    Public Property AliveStreamServers As New SortedList
    Public Property StreamSetupInfo As New SortedList
    Public Property SelectedVideoStream As New Hashtable
    Public Property VideoStreamServer As CMCCommon.StreamerServer
    Public Property VideoStreamSelectView As frmVideoStreamSelect
    Public Property FileCollectForm As frmFileCollect
    Public Property ScreenTransferSourceUser As clsUser
    Public Property StudentsLocationArea As New clsRectangleArea
#End Region

#Region " Views and targets whose change the controller follows "

    Public Property AboutView As Boolean
        Get
            Return m_bAboutView
        End Get
        Set(ByVal Value As Boolean)
            m_bAboutView = Value
            RaiseEvent AboutViewChanged()
        End Set
    End Property

    ''' <summary>
    ''' Shows the new session's panel instead of the old one's. The first session set has no
    ''' predecessor, so it is announced as its own.
    ''' </summary>
    Public Property ActiveSession As clsSession
        Get
            Return m_oActiveSession
        End Get
        Set(ByVal Value As clsSession)
            Dim oOld As clsSession = m_oActiveSession
            If oOld Is Value Then Return
            m_oActiveSession = Value
            ActiveSessionID = Value.ID
            If oOld IsNot Nothing Then oOld.Activited = False
            Value.Activited = True
            RaiseEvent ActiveSessionChanged(If(oOld, Value), Value)
        End Set
    End Property

    Public Property AutomonitorView As Boolean
        Get
            Return m_bAutomonitorView
        End Get
        Set(ByVal Value As Boolean)
            m_bAutomonitorView = Value
            RaiseEvent AutomonitorStateChanged()
        End Set
    End Property

    ''' <summary>The classroom or session whose chat is open; Nothing closes the chat.</summary>
    Public Property ChatGroup As Object
        Get
            Return m_oChatGroup
        End Get
        Set(ByVal Value As Object)
            m_oChatGroup = Value
            RaiseEvent ChatGroupChanged()
        End Set
    End Property

    Public Property HomeWorkTarget As Object
        Get
            Return m_oHomeWorkTarget
        End Get
        Set(ByVal Value As Object)
            m_oHomeWorkTarget = Value
            RaiseEvent HomeWorkTargetChanged(Value)
        End Set
    End Property

    Public Property BlockAppTarget As Object
        Get
            Return m_oBlockAppTarget
        End Get
        Set(ByVal Value As Object)
            m_oBlockAppTarget = Value
            RaiseEvent BlockAppTargetChanged(Value)
        End Set
    End Property

    Public Property Connected As Boolean
        Get
            Return m_bConnected
        End Get
        Set(ByVal Value As Boolean)
            m_bConnected = Value
            RaiseEvent ConnectionChanged(Value)
        End Set
    End Property

    ''' <summary>Whether the students report how well they follow (idle, confused, lost).</summary>
    Public Property FeedbackEnabled As Boolean
        Get
            Return m_bFeedbackEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_bFeedbackEnabled = Value
            RaiseEvent FeedbackEnabledChanged(Value)
        End Set
    End Property

    Public Property IconAlignView As Boolean
        Get
            Return m_bIconAlignView
        End Get
        Set(ByVal Value As Boolean)
            m_bIconAlignView = Value
            RaiseEvent IconAlignViewChanged(Value)
        End Set
    End Property

    Public Property MessageReceiver As Object
        Get
            Return m_oMessageReceiver
        End Get
        Set(ByVal Value As Object)
            m_oMessageReceiver = Value
            RaiseEvent MessageReceiverChanged()
        End Set
    End Property

    Public Property MonitoredStudent As clsUser
        Get
            Return m_oMonitoredStudent
        End Get
        Set(ByVal Value As clsUser)
            m_oMonitoredStudent = Value
            RaiseEvent MonitoredStudentChanged()
        End Set
    End Property

    ''' <summary>The students shown in the automonitor window; Nothing closes it.</summary>
    Public Property MonitoredUsers As SortedList
        Get
            Return m_oMonitoredUsers
        End Get
        Set(ByVal Value As SortedList)
            m_oMonitoredUsers = Value
            RaiseEvent MonitoredUsersChanged()
        End Set
    End Property

    Public Property PreferenciesView As Boolean
        Get
            Return m_bPreferenciesView
        End Get
        Set(ByVal Value As Boolean)
            m_bPreferenciesView = Value
            RaiseEvent PreferenciesViewChanged()
        End Set
    End Property

    Public Property SelectedStudent As clsUser
        Get
            Return m_oSelectedStudent
        End Get
        Set(ByVal Value As clsUser)
            m_oSelectedStudent = Value
            RaiseEvent SelectedStudentChanged()
        End Set
    End Property

    Public Property SessionFilesPath As String
        Get
            Return m_sSessionFilesPath
        End Get
        Set(ByVal Value As String)
            m_sSessionFilesPath = Value
            RaiseEvent SessionFilesPathChanged(Value)
        End Set
    End Property

    Public Property SessionFilesTarget As Object
        Get
            Return m_oSessionFilesTarget
        End Get
        Set(ByVal Value As Object)
            m_oSessionFilesTarget = Value
            RaiseEvent SessionFilesTargetChanged()
        End Set
    End Property

    Public Property SplashScreenView As Boolean
        Get
            Return m_bSplashScreenView
        End Get
        Set(ByVal Value As Boolean)
            m_bSplashScreenView = Value
            RaiseEvent SplashScreenViewChanged()
        End Set
    End Property

    Public Property StudentAlignmentMode As AlignmentMode
        Get
            Return m_StudentAlignmentMode
        End Get
        Set(ByVal Value As AlignmentMode)
            m_StudentAlignmentMode = Value
            RaiseEvent StudentAlignmentModeChanged(Value)
        End Set
    End Property

    Public Property StudentSelectionArea As clsRectangleArea
        Get
            Return m_oStudentSelectionArea
        End Get
        Set(ByVal Value As clsRectangleArea)
            m_oStudentSelectionArea = Value
            RaiseEvent StudentSelectionAreaChanged()
        End Set
    End Property

    Public Property StudentSelectionState As StudSelectionState
        Get
            Return m_StudentSelectionState
        End Get
        Set(ByVal Value As StudSelectionState)
            m_StudentSelectionState = Value
            RaiseEvent StudentSelectionStateChanged()
        End Set
    End Property

    Public Property ThumbNailView As Boolean
        Get
            Return m_bThumbNailView
        End Get
        Set(ByVal Value As Boolean)
            m_bThumbNailView = Value
            RaiseEvent StudentThumbNailStateChanged(Value)
        End Set
    End Property

    Public Property ShutDownTarget As Object
        Get
            Return m_oShutDownTarget
        End Get
        Set(ByVal Value As Object)
            m_oShutDownTarget = Value
            RaiseEvent ShutdownTargetChanged()
        End Set
    End Property

    Public Property UpdateSWView As Boolean
        Get
            Return m_bUpdateSWView
        End Get
        Set(ByVal Value As Boolean)
            m_bUpdateSWView = Value
            RaiseEvent UpdateSWStateChanged(Value)
        End Set
    End Property

    Public Property FilePrgTarget As Object
        Get
            Return m_oFilePrgTarget
        End Get
        Set(ByVal Value As Object)
            m_oFilePrgTarget = Value
            RaiseEvent FilePrgTargetChanged()
        End Set
    End Property

    Public Property ThumbnailWindow As Boolean
        Get
            Return m_bThumbnailWindow
        End Get
        Set(ByVal Value As Boolean)
            m_bThumbnailWindow = Value
            RaiseEvent ThumbnailWindowChanged(Value)
        End Set
    End Property

    ''' <summary>Set once the classroom's sessions exist in the state manager.</summary>
    Public Property AreSessionsAvailable As Boolean
        Get
            Return m_bAreSessionsAvailable
        End Get
        Set(ByVal Value As Boolean)
            m_bAreSessionsAvailable = Value
            RaiseEvent SessionsAvailable(Value)
        End Set
    End Property

    Public Property ClassRoomBorders As clsRectangleArea
        Get
            Return m_oClassRoomBorders
        End Get
        Set(ByVal Value As clsRectangleArea)
            m_oClassRoomBorders = Value
            RaiseEvent ClassRoomBordersChanged()
        End Set
    End Property

    Public Property ClassName As String
        Get
            Return m_sClassName
        End Get
        Set(ByVal Value As String)
            m_sClassName = Value
            RaiseEvent ClassNameChanged()
        End Set
    End Property

#End Region

#Region " Application state "
    Public Property ApplicationReadyToRocknRoll As Boolean
    Public Property ApplicationShuttingDown As Boolean
    ''' <summary>
    ''' Set just before LogException to have an expected exception only logged; LogException clears
    ''' it again.
    ''' </summary>
    Public Property OwnExceptionHandling As Boolean
        Get
            Return m_bOwnExceptionHandling
        End Get
        Set(ByVal Value As Boolean)
            m_bOwnExceptionHandling = Value
        End Set
    End Property
    Public Property ExtremeLogging As Boolean
    Public Property SecondTutor As Boolean
    Public Property SelectTutorAtStartup As Boolean
    Public Property SystemTestActive As Boolean
    Public Property ExecuteBasicLicenseInstallerAtShutdown As Boolean
    Public Property SaveClassfile As Boolean
    Public Property AnonymousTutor As Boolean
    Public Property TutorFileWritable As Boolean = True
    Public Property TutorLoginMode As Integer
    Public Property ModuleLicensesReady As Boolean
    Public Property StudentCallCount As Integer
    Public Property ThumbNailStartDelayCounter As Integer
    Public Property NewStudentMessage As Boolean = True

    Public ReadOnly Property EXEName As String
        Get
            Return IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        End Get
    End Property

    ''' <summary>The folder the program runs from.</summary>
    Public ReadOnly Property Path As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public ReadOnly Property IsDemoInstallation As Boolean
        Get
            Return modMain.IsDemoInstallation()
        End Get
    End Property

    ''' <summary>
    ''' A content exercise is an MFF file of the content library.
    ''' </summary>
    Public Function IsExerciseMFF(ByVal sFile As String) As Boolean
        If sFile Is Nothing OrElse Not sFile.EndsWith(".mff", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim sContent As String = DRM.Common.GetContentLocation
        Return Not String.IsNullOrEmpty(sContent) AndAlso IO.Path.GetFullPath(sFile).StartsWith(IO.Path.GetFullPath(sContent), StringComparison.OrdinalIgnoreCase)
    End Function
#End Region

#Region " Settings read at start "
    Public Property ApplicationMode As Integer
    Public Property AudioMode As AudioModeType
    Public Property AppType As String = ""
    Public Property WinState As FormWindowState
    Public Property Size As Size
    Public Property Location As Point
    Public Property OSVersion As WinOSVersion
    Public Property VersionText As String = ""
    Public Property VersionText_Long As String = ""
    Public Property TutorConfPath As String = ""
    Public Property TemplateClassFileName As String = ""
    Public Property ClassDirectoryForAnonymousTutor As String = ""
    Public Property ClassFileName As String = ""
    Public Property ClassFileType As ClassFileType
    Public Property ActiveSessionID As String = "0"
    Public Property StudentFilesCollectionPath As String = ""
    Public Property LastCollectionPath As String = ""
    Public Property CollectionFolderEditable As Boolean = True
    Public Property FileCollectType As Integer
    Public Property FileLaunchMode As Integer
    Public Property AlwaysShare As Boolean
    Public Property FileCollectSeparateAsStereo As Boolean
    Public Property ThumbNailMode As Integer
    Public Property ThumbNailInterval As Integer
    Public Property SnapShotInterval As Integer
    Public Property UseThumbnailSpacing As Boolean
    Public Property ScreenTransferEnabled As Boolean
    Public Property ScreenTransferFullScreen As Boolean
    Public Property ScreenTransferStayOnTop As Boolean
    Public Property OnTheAirSizeExpanded As Boolean
    Public Property StudentNameSelection As StudentNameSelectionType
    ''' <summary>The naming that Preferences chose, under the name the Change names menu reads.</summary>
    Public Property StudentNameSelectionType As BrandPridelio.TutorCommon.StudentNameSelectionType
        Get
            Return StudentNameSelection
        End Get
        Set(ByVal Value As BrandPridelio.TutorCommon.StudentNameSelectionType)
            StudentNameSelection = Value
        End Set
    End Property
    Public Property StudentIdentificationSelection As StudentIdentificationSelectionType
    Public Property StreamTutorMediaFile As Boolean
    Public Property StreamCD As Boolean
    Public Property InternetBlockingEnabled As Boolean
    Public Property BlockOtherBrowsers As Boolean
    Public Property InternetBrowsers As String = ""
    Public Property TutorPlayerInstalled As Boolean
    Public Property TutorPlayer As String = ""
    Public Property LocalStreamerEnabled As Boolean
    Public Property ViewInfo As ViewFlag
    Public Property ExamWizardInstalled As Boolean
    Public Property ConnectionMode As ConnectionType
    Public Property UseUnicast As Boolean
    Public Property MultiPointEnabled As Boolean
    Public Property MultiStudent As Boolean
    Public Property TTSPlaybackRate As Integer
    Public Property TTSAutomaticBookmarks As Boolean
    Public Property TTSAutomaticSubtitles As Boolean
    Public Property TTSVoice As String = ""
    Public Property TTSText As String = ""
    Public Property TTSExamplesFolder As String = ""
    Public Property TTSBeep As Boolean
    Public Property TTSSilence As Boolean
    Public Property TTSSilenceFactor As Integer
    Public Property VADCustomSettingEnabled As Boolean
    Public Property VADEnabled As Boolean
    Public Property VADSensitivity As Integer
#End Region

#Region " Window places "
    Public Property FilePrgTargetViewLocation As New Point(-100, -100)
    Public Property FilePrgTargetViewSize As Size
    Public Property ShutDownTargetViewLocation As Point
    Public Property MessageSendViewLocation As Point
    Public Property ThumbnailWindowLocation As New Point(-100, -100)
    Public Property ThumbnailWindowSize As New Size(600, 400)
    Public Property ThumbnailWindowState As FormWindowState
    Public Property ThumbnailWindowViewMode As Integer
#End Region

#Region " Licensed modules "
    ''' <summary>Bit field of the licensed modules that the students are told about.</summary>
    Public Property ModuleInfo As Integer
        Get
            Return m_iModuleInfo
        End Get
        Set(ByVal Value As Integer)
            m_iModuleInfo = Value
            RaiseEvent ModuleInfoChanged()
        End Set
    End Property
    Public Property AllSessionsEnabled As Boolean = True
    Public Property SingleSessionID As Integer
    Public Property AdvancedLanguageModuleEnabled As Boolean
    Public Property APTestLicenseAvailable As Boolean
    Public Property VocabLicenseAvailable As Boolean
    Public Property InterpretingSTSLicenseAvailable As Boolean
    Public Property Mp3LicenseAvailable As Boolean
    Public Property TextToSpeechLicenseAvailable As Boolean
    Public Property ListeningComprehensionLicenseAvailable As Boolean
    Public Property ModelImitationLicenseAvailable As Boolean
    Public Property ReadingPracticeLicenseAvailable As Boolean
    Public Property RoundTableDiscussionLicenseAvailable As Boolean
    Public Property ContentExerciseAvailable As Boolean
    Public Property PronounceAvailable As Boolean
    Public Property PronounceClientFeature As String = ""
    Public Property PronounceLicenceName As String = ""
    Public Property PronounceLicenseHolder As String = ""
    Public Property VideoPairingAvailable As Boolean
    Public Property ScreenRecordAvailable As Boolean
    Public Property TelephoneAvailable As Boolean
    Public Property WhiteboardEnabled As Boolean
    Public Property VideoStreamingEnabled As Boolean
    Public Property VideoStreamServerLicensedCount As Integer
    Public Property PlayVideoEnabled As Boolean
    Public Property HomeWorkEnabled As Boolean = True
    Public Property UpdateEnabled As Boolean = True
    ''' <summary>Recording and collecting need the MP3 module.</summary>
    Public ReadOnly Property RecordingEnabled As Boolean
        Get
            Return Mp3LicenseAvailable
        End Get
    End Property
#End Region

End Class
