' Stand-in for the state manager's STM.Enums. Where the callers use several names for one meaning,
' the names are aliases of one value.
Namespace STM.Enums

    ''' <summary>What kind of client a user is connected as.</summary>
    Public Enum UserType
        Student = 1
        USER_STUDENT = Student
        Tutor = 2
        USER_TUTOR = Tutor
        Teacher = Tutor
        ''' <summary>A tutor that has joined a classroom but not yet claimed it.</summary>
        TutorCandidate = 3
    End Enum

    Public Enum LoginStatus
        DISCONNECTED
        LOGGING_IN
        LOGGED_IN
        LOGIN_DONE
        LOGGING_OUT
        LOGOUT_DONE
    End Enum

    Public Enum SessionType
        ClassSession
        GroupSession
        Group = GroupSession
        Discussion
        DEFAULT_DISCUSSION_TYPE = Discussion
        MasteringSession
        ''' <summary>A session whose users do not hear or see the other sessions.</summary>
        stcClosedSession
    End Enum

    ''' <summary>What happened to a classroom, session, user or state.</summary>
    Public Enum StateOperation
        Create = 1
        state_CREATED = Create
        CREATE_CLASSROOM = Create
        [Set] = 2
        state_MODIFIED = [Set]
        SET_PROP = [Set]
        Delete = 3
        Remove = Delete
        state_DELETED = Delete
        REMOVE_PROP = Delete
        ''' <summary>A device or workstation operation (whiteboard, stream, program...) was started.</summary>
        Start = 4
        state_JOINED = 5
        USER_CONNECT = state_JOINED
        state_LEFT = 6
        USER_DISCONNECT = state_LEFT
    End Enum

End Namespace
