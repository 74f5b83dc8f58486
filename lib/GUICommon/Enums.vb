Namespace GUICommon.Enums

    ''' <summary>The modules of the DSLL lab licence, numbered from 0.</summary>
    Public Enum ModuleTypesDSLL
        LL
        GLM
        PUR
        VM
        IW
        EM
        VideoLiveModule
        BlackboardLMSModule
        VotingModule
    End Enum

    ''' <summary>
    ''' The activity state of a session. The session publishes it to the students as its number
    ''' (property SessionState). The activity views each name the same four states in their own
    ''' words: every other name is an alias of Unknown (no activity run yet), Active (running),
    ''' Paused or Stopped (the activity has ended).
    ''' </summary>
    Public Enum SessionStates
        Unknown = 0
        SESSION_UNKNOWN = Unknown
        Idle = Unknown
        NoSession = Unknown
        sesNotLoaded = Unknown
        ssInit = Unknown
        SESSION_STATE_STOPPED = Unknown
        Prepared = Unknown
        DragDrop = Unknown
        NoActivity = Unknown
        InActive = Unknown

        Active = 1
        Running = Active
        Started = Active
        InSession = Active
        sesRunning = Active
        ssStart = Active
        SESSION_STATE_STARTED = Active
        Playing = Active
        Play = Active
        Instruction = Active
        Activity = Active
        TestStart = Active
        UP_Running = Active
        e_Pla = Active

        Paused = 2
        Pause = Paused
        sesPaused = Paused
        ssPause = Paused
        SESSION_STATE_PAUSED = Paused
        UP_Paused = Paused
        TestPause = Paused

        Stopped = 3
        Finished = Stopped
        Completed = Stopped
        Ended = Stopped
        sesStopped = Stopped
        ssHalt = Stopped
        SESSION_STATE_FINISHED = Stopped
        [Stop] = Stopped
        TestStop = Stopped
        eStopped = Stopped
        Closed = Stopped
        Terminated = Stopped
        e_EndOfSession = Stopped
        NotInSession = Stopped
        PlayerOnly = Stopped

        ''' <summary>The session is being removed; the activity timer stops.</summary>
        Removing = 4
        ''' <summary>Instruct selection: the session's audio source is being chosen.</summary>
        SESSION_AUDIOSOURCE = 5
    End Enum

    ''' <summary>
    ''' The types of the activities, the number a session's activity carries (clsActivity.Type, the
    ''' class file's ActivityType and the state manager's activity_id). The collect code names some
    ''' of them after what is collected: those names are aliases.
    ''' </summary>
    Public Enum GUIActivityTypes
        ActivityERROR = -1
        ChoiceNoActivity = 0
        ActivitySelfAccess = 1
        ActivityVocabulary = 2
        ActivityWebBrowsing = 3
        ActivityTutoring = 4
        ActivityListeningComprehension = 5
        MMCEar = ActivityListeningComprehension
        ActivityDiscussion = 6
        PhoneticFreeRecord = ActivityDiscussion
        ActivityModelImitation = 7
        ActivityReadingPractice = 8
        ActivityExam = 9
        ActivityAPTest = 10
        AptAudioCollect = ActivityAPTest
        ActivityCustom = 11
        ActivityRoundTable = 12
        ActivityTEM4 = 13
        TemTest = ActivityTEM4
        ActivityTEM8 = 14
        TemTemTest = ActivityTEM8
        ActivityContentExercise = 15
        ContentExercise = ActivityContentExercise
        ActivityTranslation = 16
        ActivityCapture = 17
        ScreenViewing = ActivityCapture
        ActivityPhone = 18
        ActivityPronounce = 19
        PhoneticPronounceFile = ActivityPronounce
        ActivityInterpreting = 21
        ActivityInterpretingSTS = 22
        AudioCollect = ActivityInterpretingSTS
        ''' <summary>Video pairing.</summary>
        ActivityVideoVocabulary = 23
        ActivityGames = 24
        ActivityFavorites = 25
        ActivityCompare = 26
        ActivityPodcast = 27
        ActivityDigitalWorkX = 28
        ActivityRoleplay = 29
    End Enum

    ''' <summary>
    ''' The activities shown in a session's activity list: bits of the tutor's ViewInfo. The bits of
    ''' the activities that BrandPridelio.TutorCommon.ViewFlag also names are the same bits.
    ''' </summary>
    <Flags()> Public Enum APPVIEWINFO
        AP_TEST = 4
        CONTENT_EXERCISE = 64
        LISTENING_COMPREHENSION = 256
        MODELREPETITION = 512
        READING_PRACTICE = 1024
        ROUNDTABLE = 2048
        VOCABULARY = 32768
        PRONOUNCE = 65536
        VIDEOVOCABULARY = 1048576
        GAMES = 4194304
        FAVORITE = 8388608
        COMPARE = 16777216
        TRANSLATION = 33554432
        CAPTURE = 67108864
        PODCAST = 134217728
        VISUAL_EXERCISE = 268435456
        ROLEPLAY = 536870912
    End Enum

    ''' <summary>The product lines an activity catalogue is chosen for.</summary>
    Public Enum ProductID
        ProductID_WIN9 = 1
        ProductID_PridelioStudio = 2
        ProductID_PridelioLab = 3
        ProductID_Colibri = 4
        ProductID_Pridelio360 = 5
        ProductID_All = 6
    End Enum

    ''' <summary>A student's recorder icon state, a player event code: Normal is the stopped player.</summary>
    Public Enum RecordingState
        Normal = 2
    End Enum

    ''' <summary>The activity_record_mode a session publishes.</summary>
    Public Enum ActivityRecordModes
        Record = 1
        FreeRecord = 2
    End Enum

    ''' <summary>
    ''' The student player's controls that a session locks (property player_locked): one bit per
    ''' control, a set bit locks it. The activities clear single bits from the masks below.
    ''' </summary>
    <Flags()> Public Enum PlayerLock
        Record = 1
        Bookmarks = 2
        Menu = 4
        MinimizeAndClose = 8
        Sidetone = 16
        Pause = 32
        All = &HFFFFFF
    End Enum

    Public Module PlayerLocks

        ''' <summary>A running activity locks every control but the sidetone.</summary>
        Public Function GetPlayerLockRegularActivity() As Integer
            Return PlayerLock.All And Not PlayerLock.Sidetone
        End Function

        ''' <summary>Free recording leaves recording and pausing to the student.</summary>
        Public Function GetPlayerLockFreeRecord() As Integer
            Return GetPlayerLockRegularActivity() And Not (PlayerLock.Record Or PlayerLock.Pause)
        End Function

    End Module

End Namespace
