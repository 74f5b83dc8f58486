Namespace BrandPridelio.TutorCommon

#Region "AlignmentMode"
    Public Enum AlignmentMode
        None
        Move
        Left
        Right
        Top
        Bottom
        ' Other names that callers use for these values
        AlignLeft = Left
        AlignRight = Right
        AlignTop = Top
        AlignBottom = Bottom
        MoveGroup = Move
        Over = Move
    End Enum
#End Region

#Region "AudioModeType"
    Public Enum AudioModeType
        Normal
        DisableAllAudios
        ''' <summary>Audio comes from elsewhere (skinny mode, demo installations).</summary>
        Remote
        ' Other names that callers use for these values
        Full = Normal
        InputOnly = DisableAllAudios
        DISABLED = DisableAllAudios
    End Enum
#End Region

#Region "ClassFileFailure"
    Public Enum ClassFileFailure
        Corrupted
        FileNotFound
        ' Other names that callers use for these values
        NotFound = FileNotFound
        Incomplete = Corrupted
    End Enum
#End Region

#Region "ClassFileType"
    ''' <summary>
    ''' The values sit at the very top of Integer (2147483645 to 2147483647), so no member can be
    ''' added after Template.
    ''' </summary>
    Public Enum ClassFileType
        File = Integer.MaxValue - 2
        Empty = Integer.MaxValue - 1
        Template = Integer.MaxValue
        ''' <summary>No class file yet: the default value of an unset field.</summary>
        Unknown = 0
        ' Other names that callers use for these values
        ClassDirectory = Unknown
        OnlyEmptyClass = Unknown
        [Default] = File
        ClassFile = File
        UserClass = File
        EmptyClass = Empty
        NewClassFromTemplate = Empty
        TemplateClass = Template
        TemplateFile = Template
    End Enum
#End Region

#Region "ConnectionType"
    ''' <summary>
    ''' Values are implicit, 0 to 3, so inserting a member renumbers every member after it.
    ''' </summary>
    Public Enum ConnectionType
        LAN
        Fast_WLAN
        Slow_WLAN
        Multipoint
        ' Other names that callers use for these values
        FastWLAN = Fast_WLAN
        SlowWLAN = Slow_WLAN
        MULTI_POINT = Multipoint
        ctMultipoint = Multipoint
        MultiPointSlave = Multipoint
    End Enum
#End Region

#Region "ContentType"
    Public Enum ContentType
        LaunchPad = 1
    End Enum
#End Region

#Region "FLASHWINFO"
    ''' <summary>
    ''' This mirrors the Win32 FLASHWINFO used by FlashWindowEx. Field order and sizes must stay as
    ''' they are for marshalling, and cbSize must hold the structure's marshalled size.
    ''' </summary>
    Public Structure FLASHWINFO
        Public cbSize As Integer
        Public hwnd As IntPtr
        Public dwFlags As Integer
        Public uCount As Integer
        Public dwTimeout As Integer
    End Structure
#End Region

#Region "FileExceptionType"
    Public Enum FileExceptionType
        NoException
        FileNotFound
        FileCorrupted
        UnauthorizedAccess
        NotSpecified
        ' Other names that callers use for these values
        None = NoException
        NotFound = FileNotFound
        NoFileCreated = FileNotFound
        Corrupted = FileCorrupted
        FileAccessException = UnauthorizedAccess
        DirectoryAccessException = UnauthorizedAccess
        FileUnacceptableAccessPrivileges = UnauthorizedAccess
    End Enum
#End Region

#Region "FileLaunchInitiateView"
    Public Enum FileLaunchInitiateView
        NotDefined
        SessionFiles
        ReadingPractice
        TEMActivity
        ' Other names that callers use for these values
        Directory = SessionFiles
        ALL_SESSIONS = SessionFiles
        ReadingPracticeView = ReadingPractice
        TEM_Assessment = TEMActivity
    End Enum
#End Region

#Region "FileLaunchType"
    Public Enum FileLaunchType
        LaunchFromSharedFolder
        CopyAndLaunch
    End Enum
#End Region

    Public Enum FileCollectType
        CollectAsWav
        CollectAsMp3
        CollectAsWma
        CollectAsMff
    End Enum

#Region "InstallationStatus"
    Public Enum InstallationStatus
        NotFound = -1
        Installed = 0
    End Enum
#End Region

#Region "InternetBlockingMode"
    ''' <summary>
    ''' The flags combine, so 3 means blocking is enabled and other browsers are blocked too. A
    ''' value of 0 means no blocking and has no named member.
    ''' </summary>
    <Flags()> Public Enum InternetBlockingMode

        BlockingEnabled = 1 'bit 1
        BlockOtherBrowsers = 2 'bit 2

        ' Other names that callers use for these values
        InternetBlocking = BlockingEnabled

        BrowsersBlocking = BlockOtherBrowsers

    End Enum
#End Region

#Region "LicenseEntryCount"
    ''' <summary>
    ''' lic_3 and lic_4 share the value 6, so converting 6 back to a name cannot tell them apart.
    ''' Compare the numbers, not the names.
    ''' </summary>
    Public Enum LicenseEntryCount
        lic_1 = 7
        lic_2 = 8
        lic_3 = 6
        lic_4 = 6
        lic_5 = 3
    End Enum
#End Region

#Region "LicenseProduct"
    ''' <summary>
    ''' Product IDs of the lines whose tutor keeps its own audio mode. The Study line uses 63 and
    ''' 90 to 98, so none of its licences maps to these.
    ''' </summary>
    Public Enum LicenseProduct
        DictateEnglishBasic = 1
        DictateEnglishPlus = 2
        TOFEnglishBasic = 3
        TOFEnglishPlus = 4
    End Enum
#End Region

#Region "LicenseMode"
    ''' <summary>
    ''' 0 and 1 match LicenseModeMin and LicenseModeMax in Constant.
    ''' </summary>
    Public Enum LicenseMode
        Traditional
        Floating
    End Enum
#End Region

#Region "MessageCommands"
    ''' <summary>
    ''' What a student does with the tutor's message (Message/Tutor/Command): TutorShow shows it for
    ''' its ShowTime, TutorShowOnce shows it until the student closes it.
    ''' </summary>
    Public Enum MessageCommands
        TutorShow
        TutorShowOnce
    End Enum
#End Region

#Region "MessageType"
    Public Enum MessageType
        ShowStatic = 1
        ShowTimed = 2
    End Enum
#End Region

#Region "Remote Cam Stretch Mode"
    Public Enum RemoteStretchMode
        Normal
        Stretch
    End Enum
#End Region

#Region "ScreenTransferFlag"
    ''' <summary>
    ''' Each member shifts the previous bit left, giving 1, 2, 4 and 8. A new flag would be
    ''' OnTheAirSizeSuppressed &lt;&lt; 1, which is 16. For example, ShowInWindow Or
    ''' OriginalTopOrder is 6.
    ''' </summary>
    <Flags()> Public Enum ScreenTransferFlag
        None = 0
        Disabled = 1 'bit 1
        ShowInWindow = Disabled << 1 'bit 2
        OriginalTopOrder = ShowInWindow << 1 'bit3
        OnTheAirSizeSuppressed = OriginalTopOrder << 1 'bit4
        ' Other names that callers use for these values
        ScreenTransferOnTutor = None
    End Enum
#End Region

#Region "SourceStreamingMode"
    ''' <summary>
    ''' There is no zero member, so 0 means no source is selected.
    ''' </summary>
    <Flags()> Public Enum SourceStreamingMode
        StreamTutorMediafile = 1
        StreamStudentMediafile = 2
        StreamTutorCD = 4
        ' Other names that callers use for these values
        MediaFiles = StreamTutorMediafile
        CDs = StreamTutorCD
    End Enum
#End Region

#Region "These Enums refer to the index for relevant array in common.Array "
    ''' <summary>
    ''' Lookup is by position only. For example, StreamVideoInputIndex.compo1 is 2, which selects
    ''' "compo1".
    ''' </summary>
    Public Enum StreamVideoInputIndex
        svideo1
        compoviasvideo2
        compo1
        compo2
    End Enum
    Public Enum StreamVideoSizeIndex
        D1
        cif
        gcif
    End Enum
    Public Enum StreamVideoNormIndex
        pal
        ntsc
    End Enum
    Public Enum StreamVideoDeinterlaceIndex
        none
        scale
        x
    End Enum
    Public Enum StreamVideoQualityIndex
        Best
        High
        Medium
        Low
        Mobile
    End Enum
#End Region

#Region "StudentIdentificationSelectionType"
    Public Enum StudentIdentificationSelectionType
        PCName
        UserName
        ' Other names that callers use for these values
        ComputerName = PCName
        LOGIN_USER = PCName
        REGISTERED_USER = UserName
    End Enum
#End Region

#Region "StudentIdentifierType"
    Public Enum StudentNameSelectionType
        UseExisting
        AskFromStudent
        UserName
        PCName
        IPAddress
        LDAP
        ''' <summary>Names read from the class file.</summary>
        ClassFile
        ' Other names that callers use for these values
        ''' <summary>The PC name, numbered by the student's sound device where one PC seats several.</summary>
        SoundDevice = PCName
        EXISTING = UseExisting
        StudentNameExisting = UseExisting
        ASK = AskFromStudent
        StudentNameAskEveryLogon = AskFromStudent
        StudentNameVisibility = AskFromStudent
        USER = UserName
        StudentNameUser = UserName
        StudentLoginNames = UserName
        PC = PCName
        ComputerName = PCName
        StudentNamePC = PCName
        IP = IPAddress
        StudentNameIPAddress = IPAddress
        StudentNameLDAP = LDAP
        LDAPUsername = LDAP
        snstLDAPUserName = LDAP
        SoundcardID = SoundDevice
        LoadFromClassFile = ClassFile
        AnnotationFile = ClassFile
    End Enum
#End Region

#Region "StudentPlayerVisibility"
    Public Enum StudentPlayerVisibility
        KeepExisting
        HideWhenActivityStarted
        ShowWhenActivatyStarted
        ' Other names that callers use for these values
        Shown = ShowWhenActivatyStarted
        Hidden = HideWhenActivityStarted
        SHOWD_NOTPOSSIBLE = KeepExisting
        SHOWD_MASTERTRACKPOSSIBLE = KeepExisting
    End Enum
#End Region

    ''' <summary>
    ''' N810 is 1. SnapShotImageSizeN810 and ilstStudSessionIconsN810 exist for this connection
    ''' type.
    ''' </summary>
    Public Enum StudentConnectionType
        LAN        '0
        N810
        ' Other names that callers use for these values
        Normal = LAN
        NORMAL_WINDOWS = LAN
        WORKSTATION = LAN
        Tutor = LAN
        SERVER = N810
        STS2Server = N810
    End Enum

#Region "StudyConfigItem"
    Public Enum StudyConfigItem
        SystemLicense
        SystemServerAddress
        ''' <summary>Opens the configuration without choosing an item.</summary>
        eNone = -1
        ' Other names that callers use for these values
        ServerAddress = SystemServerAddress
    End Enum
#End Region

#Region "StudyConfigTab"
    Public Enum StudyConfigTab
        System
        ' Other names that callers use for these values
        eGeneral = System
        Multipoint = System
    End Enum
#End Region

#Region "StudSelectionState"
    Public Enum StudSelectionState
        NotSelecting
        SelectingToSession
        SelectingToGroup
        SelectingToScreenSource
        SelectingToSessionAudioSource
        SelectingChairman
        SelectingSTSDelegates
        SelectingSTSInterpreters
        ' Other names that callers use for these values
        None = NotSelecting
        NotSelected = NotSelecting
        NOT_SELECTING = NotSelecting
        SESSTUD_SELECTION_NONE = NotSelecting
        Normal = NotSelecting
        Idle = NotSelecting
        Ended = NotSelecting
        StudentsChanged = NotSelecting
        StudInSession = NotSelecting
        StudentSelection = SelectingToSession
        Active = SelectingToSession
        Multi = SelectingToSession
        StudInReceiverList = SelectingToSession
        Realtime_Media = SelectingToSession
        Started = SelectingToGroup
        FreeSelection = SelectingToGroup
        IN_PROGRESS = SelectingToGroup
        HiLight = SelectingToGroup
        ScreenTransferSource = SelectingToScreenSource
        SESSTUD_SELECTION_TRANSFER = SelectingToScreenSource
        SESSTUD_SELECTION_INSTRUCT = SelectingToScreenSource
        IM = SelectingToScreenSource
        SSS_Selecting = SelectingToSessionAudioSource
        File_Media = SelectingToSessionAudioSource
        Talking = SelectingChairman
        Audio_Conference = SelectingChairman
        SESSTUD_SELECTION_COMPATIBLE = SelectingChairman
        SelectDelegates = SelectingSTSDelegates
        Multiselect = SelectingSTSDelegates
        SelectInterpreters = SelectingSTSInterpreters
        Audio_Media = SelectingSTSInterpreters
    End Enum
#End Region

    ''' <summary>
    ''' Numbering is implicit, and ThumbNailModeDefault (3) relies on Normal staying fourth.
    ''' </summary>
    Public Enum ThumbNailMode
        ThumbnailNone '0
        ThumbnailView '1
        ThumbnailInMonitor '2: means that the thumbnail is shown in the Monitor window
        Normal '3 Earlier ThumbnailInClassroom 
        ThumbnailViewOnly '4:earlier ThumbnailOnly
    End Enum

    Public Enum TutorLoginModes
        NoLogin
        LoginRequested
        ' Other names that callers use for these values
        Not_Required = NoLogin
        Required = LoginRequested
    End Enum


    ''' <summary>
    ''' Numbering starts at 1, so the default value 0 matches no sort mode.
    ''' </summary>
    Public Enum UserSortMode As Integer
        byPosition = 1
        byPositionDescending = 2
        byName = 3
        byNameDescending = 4
        byLocation_FrontToBack_LeftToRight = 5
        byLocation_FrontToBack_RightToLeft = 6
        byLocation_BackToFront_LeftToRight = 7
        byLocation_BackToFront_RightToLeft = 8
        byTestIDAscending = 9
        ''' <summary>Users grouped by their group.</summary>
        Group = 10
        ' Other names that callers use for these values
        NameASC = byName
        SORTMODE_NAME = byName
        NameDESC = byNameDescending
        PositionASC = byPosition
        PositionDESC = byPositionDescending
        LocationLR = byLocation_FrontToBack_LeftToRight
        LocationRL = byLocation_FrontToBack_RightToLeft
        LocationBFLR = byLocation_BackToFront_LeftToRight
        LocationBFRL = byLocation_BackToFront_RightToLeft
        ID = byTestIDAscending
    End Enum
    Public Enum UserCollectStatus
        Idle
        Saving
        Copying
        Collected
        Exception
        Waiting
        NothingToCollect
    End Enum
    'Enum for the status info received from the user player
    Public Enum UserCollectCommand
        Idle
        Collect
        CancelCollect
    End Enum
    ''' <summary>
    ''' Zero matches no member and falls in neither range. New statuses would go below -8.
    ''' </summary>
    Public Enum UserPlayerStatus
#Region "Values <0 are error or status, values >0 are point values."
        None = -1
        FileInfo = -2
        PlayerError = -3
        FileOpenStatus = -4
        InternetDisabled = -5
        InternetEnabled = -6
        DocumentLaunched = -7
        ProgramLaunched = -8
#End Region
    End Enum

    'View Flag Enum
    <Flags()> Public Enum ViewFlag
        None = 0
        Tutoring_DontMinimizeUI = 2

        ViewAPExamActivity = 4
        ViewTEM4Activity = 8
        ViewTEM8Activity = 16
        ViewContentExerciseActivity = 64
        ViewDiscussionActivity = 128
        ViewListeningComprehensionActivity = 256
        ViewModelImitationActivity = 512
        ViewReadingPracticeActivity = 1024
        ViewRoundTableActivity = 2048
        ViewTelephoneActivity = 4096
        ViewTutoringActivity = 8192
        ViewWebBrowsingActivity = 16384
        ViewVocabularyTestActivity = 32768
        ViewPronunciationActivity = 65536
        ViewExamActivity = 131072
        ViewInterpretingActivity = 262144
        ViewInterpretingSTSActivity = 524288
        ViewVideoPairingActivity = 1048576
        IsConfigured = 2097152
        ' Other names that callers use for these values
        Not_Minimized = Tutoring_DontMinimizeUI
        AproctorView = ViewAPExamActivity
        ViewVocabActivityEmbedded = ViewVocabularyTestActivity
        ViewInfoIsFirstTime = IsConfigured
        ''' <summary>The embedded views that selectAllActivityViewFlags also turns on, on the free bits.</summary>
        ViewLaunchCommandEmbedded = 1
        ViewMapFSTemplateEmbedded = 32
        ViewMapTutorDataEmbedded = 4194304
        ViewMasterInstructionsEmbedded = 8388608
        ViewPollQueryEmbedded = 16777216
        ViewQuizTestEmbedded = 33554432
        ViewSendFromFolderEmbedded = 67108864
        ViewSendingFilesEmbedded = 134217728
        ViewSyncDBEmbedded = 268435456
        ViewFileActivityEmbedded = 536870912
        ViewAssessmentTable = 1073741824
        ViewFilesActivityTable = &H80000000
    End Enum

    'WinOS Version Enum
    Public Enum WinOSVersion
        ''' <summary>
        ''' These match the Windows major version number, which is 5 for 2000/XP and 6 for Vista.
        ''' </summary>
        XP_Win2000 = 5
        Vista = 6

        ' Other names that callers use for these values
        XP = XP_Win2000

        WinOSXp = XP_Win2000

        NT = XP_Win2000

        Windows8x = Vista

    End Enum

End Namespace
