Namespace GUICommon.TEMActivity

    ''' <summary>
    ''' The steps of a TEM oral test. The tutor's test dialog (frmTEMView), the TEM4 and the TEM8
    ''' activities name the same steps in their own words: the other names are aliases. The step is
    ''' sent to the students as its number; the ID request is 1 in both tests.
    ''' </summary>
    Public Enum TestState
        NotInitialized = 0
        NOT_RUNNING = NotInitialized
        None = NotInitialized

        RequestIDs = 1
        TestIDInquiry = RequestIDs
        IDs_DONE = 2
        TestIDDone = IDs_DONE

        Initializing = 3
        Institute = 4
        ENTER_INSTITUTE_INFO = Institute
        InstituteQuery = Institute

        Retell_Ready = 5
        Retell_Play = Retell_Ready
        RETELL_FILE_ON = Retell_Ready
        RETELL_PAUSED = 6
        Retell_Completed = 7
        RETELL_FINISHED = Retell_Completed

        Impromptu_Ready = 8
        Impromptu_Play = Impromptu_Ready
        IMPROMPTU_ON = Impromptu_Ready
        IMPROMPTU_PAUSED = 9
        Impromptu_Completed = 10
        IMPROMPTU_FINISHED = Impromptu_Completed

        PREPARING_ON = 11
        PREPAIRING_PAUSED = 12

        Dialog_PairsMade = 13
        Dialog_Play = Dialog_PairsMade
        DIALOG_ON = Dialog_PairsMade
        DIALOG_PAUSED = 14
        Dialog_Completed = 15

        EtoCStart = 16
        INTERPRET_E2C = EtoCStart
        INTERPRET_E2C_PAUSED = 17
        CtoEStart = 18
        INTERPRET_C2E = CtoEStart
        INTERPRET_C2E_PAUSED = 19

        CommentStart = 20
        MAKE_COMMENT = CommentStart
        CommentRecord = 21
        CommentTrackDone = 22

        TestReady = 23
        TestRecord = 24
        TestPause = 25

        Completed = 26
    End Enum

    ''' <summary>The TEM test, as sent to the students (TEM4 is 0, TEM8 is 1).</summary>
    Public Enum ActivityType
        TEM4 = 0
        TemfourActivity = TEM4
        TEM8Oral = 1
        TemeightActivity = TEM8Oral
    End Enum

End Namespace
