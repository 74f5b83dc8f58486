' Checks that a student's software matches the tutor's, subscribes the controller to state-manager
' property changes, and writes the classroom's default properties. CheckVersions reads version
' numbers from the tutor's own state list (MYWORKSTATION) and from the student's, logs them, and
' stores the outcome on the student as VersionText, Failure and FailureText.
' CheckStatemanagerVersions compares the local STM client interface version with
' STMServer_VersionInfo, which must be filled before it is called. HookSTMProperties(True)
' registers path and handler pairs on m_STM.Interface.Events, and HookSTMProperties(False) removes
' the same pairs. SetClassroomDefaultPropertiesToSTM pushes a PropertyBag through
' m_STM.CommonOperations.SetState, then waits for module licences before writing the properties
' that come from the licence.
Option Strict Off
Option Explicit On

Imports BrandPridelio.TutorCommon
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports STM.EventArguments
Imports TutorFramework
Imports TutorFramework.EventArguments
Imports TutorFramework.Constants
Imports STM.Names

Partial Public Class clsSTMController
	Implements IDisposable

    ''' <summary>
    ''' Compares major and minor numbers only, and build numbers only appear in the log. When oUser
    ''' is Nothing the method returns False, because bVerOK keeps its default, and it leaves the
    ''' user untouched. Otherwise it always sets oUser.VersionText and oUser.Failure, and sets
    ''' FailureText only on a mismatch. The .NET Framework comparison is logged but never changes
    ''' the result.
    ''' </summary>
    Public Shared Function CheckVersions(ByVal oUser As clsUser) As Boolean
        Dim bVerOK As Boolean
        Dim bFW_OK As Boolean

        ' With no student object nothing can be read or flagged, so the method only logs this case
        ' and returns False.
        If oUser Is Nothing Then
            APPLOG.WriteLine("Checking SW-versions failed.  Student is NOTHING !!!")
        Else

            Dim sMinor As String
            Dim iTutorMajorVer As Integer
            Dim iTutorMinorVer As Integer
            Dim iStudentMajorVer As Integer
            Dim iStudentMinorVer As Integer

            ' With Option Strict Off, GetProperty's result is converted to Integer at run time. If
            ' it returns Nothing, the variable becomes 0.
            iTutorMajorVer = MYWORKSTATION.STMUser.StateListInterface.GetProperty(PN_VER_MAJOR)
            iTutorMinorVer = MYWORKSTATION.STMUser.StateListInterface.GetProperty(PN_VER_MINOR)
            iStudentMajorVer = oUser.STMUser.StateListInterface.GetProperty(PN_VER_MAJOR)
            iStudentMinorVer = oUser.STMUser.StateListInterface.GetProperty(PN_VER_MINOR)

            Dim iTutorSTMMajor As Integer
            Dim iTutorSTMMinor As Integer
            Dim iStudentSTMMajor As Integer
            Dim iStudentSTMMinor As Integer
            Dim iTutorBuild As Integer
            Dim iStudentBuild As Integer
            Dim iStudentSTMBuild As Integer
            Dim iTutorSTMBuild As Integer

            ' Build numbers are read only so they can be logged. They take no part in the
            ' comparison below.
            iTutorBuild = MYWORKSTATION.STMUser.StateListInterface.GetProperty(PN_VER_BUILD)
            iStudentBuild = oUser.STMUser.StateListInterface.GetProperty(PN_VER_BUILD)
            iStudentSTMMajor = oUser.STMUser.StateListInterface.GetProperty(STM.Names.STM.Version.Major._Path)
            iStudentSTMMinor = oUser.STMUser.StateListInterface.GetProperty(STM.Names.STM.Version.Minor._Path)
            iTutorSTMMajor = MYWORKSTATION.STMUser.StateListInterface.GetProperty(STM.Names.STM.Version.Major._Path)
            iTutorSTMMinor = MYWORKSTATION.STMUser.StateListInterface.GetProperty(STM.Names.STM.Version.Minor._Path)

            iStudentSTMBuild = oUser.STMUser.StateListInterface.GetProperty(STM.Names.STM.Version.Build._Path)
            iTutorSTMBuild = MYWORKSTATION.STMUser.StateListInterface.GetProperty(STM.Names.STM.Version.Build._Path)

            APPLOG.WriteLine("Checking application software versions")

            ' Produces a line such as " Tutor GUI: 4.2.123  STM:  3.1.45", with each version
            ' written as major.minor.build.
            APPLOG.WriteLine(" Tutor                       GUI: " & iTutorMajorVer.ToString() & "." & iTutorMinorVer.ToString() & "." & iTutorBuild.ToString() _
                & "  STM:  " & iTutorSTMMajor.ToString() & "." & iTutorSTMMinor.ToString() & "." & iTutorSTMBuild.ToString())

            APPLOG.WriteLine(" Student                     GUI: " & iStudentMajorVer.ToString() & "." & iStudentMinorVer.ToString() & "." & iStudentBuild.ToString() _
                & "  STM:  " & iStudentSTMMajor.ToString() & "." & iStudentSTMMinor.ToString() & "." & iStudentSTMBuild.ToString())

            ' STM major and minor must match for every connection type. For example, student STM
            ' 3.1.50 against tutor 3.1.45 passes, while 3.2.x against 3.1.x fails.
            bVerOK = (iStudentSTMMajor = iTutorSTMMajor) And (iStudentSTMMinor = iTutorSTMMinor)

            ' The GUI version is also required to match, but only for NORMAL_WINDOWS connections.
            ' Other connection types pass on the STM check alone.
            If oUser.ConnectionType = StudentConnectionType.NORMAL_WINDOWS Then
                bVerOK = bVerOK And (iStudentMajorVer = iTutorMajorVer) And (iStudentMinorVer = iTutorMinorVer)
            End If

            ' Pads the minor number to at least two digits for display. Major 4 and minor 5 give
            ' "4.05", minor 12 gives "4.12", and minor 123 stays "4.123".
            sMinor = iStudentMinorVer.ToString()

            If sMinor.Length = 1 Then
                sMinor = "0" & sMinor
            End If

            Dim sVersion As String
            sVersion = iStudentMajorVer.ToString() & "." & sMinor

            ' Set whether or not the versions match, so the student always shows its version text.
            oUser.VersionText = sVersion

            'Check .NET Framework versions and display
            APPLOG.WriteLine("Checking Framework versions")

            Dim dotNetTutor As Version
            Dim dotNetStudent As Version

            ' The property value is assigned to a Version variable through late binding under
            ' Option Strict Off. Either value may be Nothing when the workstation has not
            ' published it.
            dotNetTutor = MYWORKSTATION.GetSTMProperty(STM.Names.STM.Version.dotNetFramework._Path)
            dotNetStudent = oUser.GetSTMProperty(STM.Names.STM.Version.dotNetFramework._Path)

            ' Both sides are evaluated because this is And, not AndAlso. That is harmless here
            ' since both are only null checks, and both objects must exist before ToString and
            ' Major are used.
            If dotNetStudent IsNot Nothing And dotNetTutor IsNot Nothing Then
                APPLOG.WriteLine(" Tutor                       " & dotNetTutor.ToString())
                APPLOG.WriteLine(" Student                     " & dotNetStudent.ToString())

                ' Only major and minor are compared, so 4.0.30319 and 4.0.x count as equal. The
                ' empty Then branch leaves bFW_OK False when they match, so a True value marks a
                ' mismatch.
                If dotNetTutor.Major.Equals(dotNetStudent.Major) And dotNetTutor.Minor.Equals(dotNetStudent.Minor) Then
                Else
                    ' True here means the tutor's and the student's Framework major or minor
                    ' numbers differ.
                    bFW_OK = True
                End If
            Else
                ' When either version is missing, bFW_OK stays False, so the summary below reports
                ' the Framework versions as equal.
                If dotNetTutor Is Nothing Then
                    APPLOG.WriteLine(" Tutor Framework version is not available")
                End If
                If dotNetStudent Is Nothing Then
                    APPLOG.WriteLine(" Student Framework version is not available")
                End If

            End If

            ' Failure depends only on the application and STM versions. A Framework mismatch never
            ' sets it.
            oUser.Failure = Not bVerOK

            ' The Framework result is only logged on the branch where the software versions match.
            If bVerOK Then
                APPLOG.WriteLine("Software versions are equal")
                If bFW_OK Then
                    APPLOG.WriteLine("Framework versions are NOT EQUAL !!!!")
                Else
                    APPLOG.WriteLine("Framework versions are equal")
                End If
            Else
                ' Each LOCAL.Text call takes a resource key and the English fallback text. The
                ' three messages are joined with line breaks into one failure text shown for the
                ' student.
                oUser.FailureText = LOCAL.Text("STUDFAILURE_SW_1", "Student application software versions are not consistent with Tutor software!") _
                                & vbNewLine & LOCAL.Text("STUDFAILURE_SW_2", "This may cause system malfunctions.") _
                                & vbNewLine & LOCAL.Text("STUDFAILURE_SW_3", "Student software update is recommended.")
                APPLOG.WriteLine("Software versions are NOT EQUAL !!!!")

                ' Repeats the first failure line in the application status area in red, so the
                ' tutor sees the mismatch without opening the student.
                APPVIEW.AppStatusWriteRed(LOCAL.Text("STUDFAILURE_SW_1", "Student application software versions are not consistent with Tutor software!"), False)

            End If
        End If

        Return bVerOK
    End Function
    ''' <summary>
    ''' Returns True without checking while the application is shutting down, so a closing session
    ''' never reports a mismatch. Otherwise it compares the local STM interface's major and minor
    ''' numbers with STMServer_VersionInfo. For example, client 3.1 against server 3.1 passes, and
    ''' client 3.1 against server 3.2 fails.
    ''' </summary>
    Private Function CheckStatemanagerVersions() As Boolean
        If APPMODEL.ApplicationShuttingDown Then
            Return True
        End If

        Dim iTutorMajorVer As Integer
        Dim iTutorMinorVer As Integer

        ' m_STM.Interface must be available here, and STMServer_VersionInfo must already hold the
        ' server's version, because both are dereferenced unconditionally.
        iTutorMajorVer = m_STM.Interface.Version.Major
        iTutorMinorVer = m_STM.Interface.Version.Minor

        APPLOG.WriteLine("Checking STM server and client versions")

        APPLOG.WriteLine("  Server                     " & STMServer_VersionInfo.Major.ToString() & "." & STMServer_VersionInfo.Minor.ToString())
        APPLOG.WriteLine("  Client                     " & iTutorMajorVer.ToString() & "." & iTutorMinorVer.ToString())

        Dim bVerOK As Boolean
        ' Build and revision numbers are not compared, so servers that differ only in build still
        ' count as matching.
        bVerOK = (iTutorMajorVer = STMServer_VersionInfo.Major) And (iTutorMinorVer = STMServer_VersionInfo.Minor)

        If bVerOK Then
            APPLOG.WriteLine("Versions are equal")
        Else
            APPLOG.WriteLine("Versions are NOT equal")
        End If

        Return bVerOK
    End Function
    ''' <summary>
    ''' With bHook True, registers each property path with a handler. With False, removes the same
    ''' path, delegate type and handler combinations. The delegate type decides the level at which a
    ''' change is reported: user (STMUserPropertyChanged), session (STMSessionPropertyChanged) or
    ''' classroom (STMClassRoomPropertyChanged). A single path, such as the streamer path, can be
    ''' watched at several levels, each with its own handler.
    ''' </summary>
    Private Sub HookSTMProperties(ByVal bHook As Boolean)

        If bHook Then
            'Audio Levels
            m_STM.Interface.Events.HookProperty(Concat(Audio._Path, Wildcards._Any, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf User_Audio_changed))
            ' At session and classroom level, audio paths take one wildcard segment under Audio.
            ' At user level, the hook above takes two.
            m_STM.Interface.Events.HookProperty(Concat(Audio._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf Session_Audio_changed))
            m_STM.Interface.Events.HookProperty(Concat(Audio._Path, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf Classroom_Audio_changed))

            'Open program
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Programs._Path, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf Classroom_LaunchProgram_Changed))
            ' Program launches are watched at all three levels, each with a dedicated handler, so
            ' a change at any level reaches the controller.
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Programs._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf Session_LaunchProgram_Changed))
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Programs._Path, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf User_LaunchProgram_Changed))
            'Open document
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Documents._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf Session_LaunchFile_Changed))
            'Others
            m_STM.Interface.Events.HookProperty(Whiteboard._Path, New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
            ' ClassroomPropertyChanged serves whiteboard, streamer, screen receive, handouts and
            ' external-app paths alike. It therefore has to tell the changes apart by path.
            m_STM.Interface.Events.HookProperty(STM.Names.Streamer._Path, New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
            m_STM.Interface.Events.HookProperty(STM.Names.Screen.Receive._Path, New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Handouts._Path, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
            m_STM.Interface.Events.HookProperty(Concat(ExternalApp._Path, Wildcards._Any, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))

            ' SessionPropertyChanged is the shared session-level handler. PN_PLAYER_LOCKED is
            ' watched here and again at user level below.
            m_STM.Interface.Events.HookProperty(PN_PLAYER_LOCKED, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
            m_STM.Interface.Events.HookProperty(STM.Names.Streamer._Path, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
            m_STM.Interface.Events.HookProperty(Whiteboard._Path, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
            m_STM.Interface.Events.HookProperty(STM.Names.Screen.Receive._Path, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Handouts._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
            m_STM.Interface.Events.HookProperty(Concat(ExternalApp._Path, Wildcards._Any, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))

            ' Most user-level paths go to the single UserProperty_changed handler. A new watched
            ' user property needs a line here and a matching unhook in the Else branch, or its
            ' handler stays registered after teardown.
            m_STM.Interface.Events.HookProperty(License._Error, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(Workstation.LockScreen._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(Workstation.LockKeyboard._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(Workstation.LockMouse._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_USER_FOLLOW_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_HELP_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_NAME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            ' Literal paths are used exactly as written. The unhook call below repeats the same
            ' literal, and the two must stay identical for the pair to match.
            m_STM.Interface.Events.HookProperty("STS/InterpreterLanquage", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_CLASSROOM_POS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(STM.Names.Screen.Transfer._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(STM.Names.Screen.Receive._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_WEBCLIENT_NAME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_STATE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_COL_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_LOCKED, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_TEST_RESPONSE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_FILEINFO, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_ERRORCODE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_ERRORTEXT, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_PLAYER_FILEOPEN_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

            m_STM.Interface.Events.HookProperty(PN_MIXER_MIC_RVOLUME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_MIXER_WAVEOUT_RVOLUME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_MIXER_RECORDINGLINE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(STM.Names.Streamer._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(Whiteboard._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_WANTEDCLASS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_NET_DISABLED, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

            ' Document paths are watched twice. At session level they go to
            ' Session_LaunchFile_Changed, and at user level to the general user handler.
            m_STM.Interface.Events.HookProperty(Concat(Workstation.Documents._Path, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_POLLQUERY, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty("PollQuery/ViewExists", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_MESSAGE_USER_TEXT, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

            m_STM.Interface.Events.HookProperty(Concat(Workstation.Handouts._Path, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            ' Concat appends a wildcard segment, so every entry under PN_HANDOUT_REQUESTED is
            ' reported, not just the node itself.
            m_STM.Interface.Events.HookProperty(Concat(PN_HANDOUT_REQUESTED, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_ACT_APTEST_USERID, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_SOUNDWIZ_CONTENT, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_TEMPFILES_CLEARED, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty(PN_LOGFILES_STATE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty("Activities/TEM/UserID", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

            ' Phone state is watched through both the named _PhoneSystem path and the literal
            ' "Phone/Session" path.
            m_STM.Interface.Events.HookProperty(STM.Names.STM._PhoneSystem, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            m_STM.Interface.Events.HookProperty("Phone/Session", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
        Else
            ' Exceptions raised while unhooking are caught and discarded, so the caller's teardown
            ' continues normally even if the event source can no longer accept calls.
            Try
                ' Each unhook mirrors one hook above, with the same path, the same delegate type
                ' and the same handler. Both lists have to be edited together.
                m_STM.Interface.Events.UnhookProperty(Concat(Audio._Path, Wildcards._Any, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf User_Audio_changed))
                m_STM.Interface.Events.UnhookProperty(Concat(Audio._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf Session_Audio_changed))
                m_STM.Interface.Events.UnhookProperty(Concat(Audio._Path, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf Classroom_Audio_changed))
                'Open program
                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Programs._Path, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf Classroom_LaunchProgram_Changed))
                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Programs._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf Session_LaunchProgram_Changed))
                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Programs._Path, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf User_LaunchProgram_Changed))
                'Open document
                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Documents._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf Session_LaunchFile_Changed))
                'Other
                m_STM.Interface.Events.UnhookProperty(Whiteboard._Path, New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Streamer._Path, New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Screen.Receive._Path, New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Handouts._Path, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(Concat(ExternalApp._Path, Wildcards._Any, Wildcards._Any), New STM.Events.STMClassRoomPropertyChanged(AddressOf ClassroomPropertyChanged))

                ' The session-level unhooks follow the same order as the hooks, which makes it
                ' easier to check that the two lists correspond.
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_LOCKED, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Streamer._Path, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(Whiteboard._Path, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Screen.Receive._Path, New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Handouts._Path, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))
                m_STM.Interface.Events.UnhookProperty(Concat(ExternalApp._Path, Wildcards._Any, Wildcards._Any), New STM.Events.STMSessionPropertyChanged(AddressOf SessionPropertyChanged))


                ' User-level unhooks for UserProperty_changed. Each line here answers one
                ' registration in the hook branch.
                m_STM.Interface.Events.UnhookProperty(License._Error, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(Workstation.LockScreen._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(Workstation.LockKeyboard._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(Workstation.LockMouse._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_USER_FOLLOW_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_HELP_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_NAME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty("STS/InterpreterLanquage", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_CLASSROOM_POS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Screen.Transfer._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Screen.Receive._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_WEBCLIENT_NAME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_STATE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_COL_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_LOCKED, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_TEST_RESPONSE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_FILEINFO, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_ERRORCODE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_ERRORTEXT, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_PLAYER_FILEOPEN_STATUS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

                m_STM.Interface.Events.UnhookProperty(PN_MIXER_MIC_RVOLUME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_MIXER_WAVEOUT_RVOLUME, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_MIXER_RECORDINGLINE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(STM.Names.Streamer._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(Whiteboard._Path, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_WANTEDCLASS, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_NET_DISABLED, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Documents._Path, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_POLLQUERY, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty("PollQuery/ViewExists", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_MESSAGE_USER_TEXT, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

                m_STM.Interface.Events.UnhookProperty(Concat(Workstation.Handouts._Path, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(Concat(PN_HANDOUT_REQUESTED, Wildcards._Any), New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_ACT_APTEST_USERID, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_SOUNDWIZ_CONTENT, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_TEMPFILES_CLEARED, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty(PN_LOGFILES_STATE, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty("Activities/TEM/UserID", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))

                m_STM.Interface.Events.UnhookProperty(STM.Names.STM._PhoneSystem, New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
                m_STM.Interface.Events.UnhookProperty("Phone/Session", New STM.Events.STMUserPropertyChanged(AddressOf UserProperty_changed))
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the classroom's starting state. Licence-independent settings go first, then a
    ''' property bag of locks and chat settings is applied through SetState on oClassroom.
    ''' Licence-dependent values are written only after WaitModuleLicenses returns, and the product
    ''' ID is recorded for the current user at the end.
    ''' </summary>
    Private Sub SetClassroomDefaultPropertiesToSTM(ByVal oClassroom As STM.Objects.IClassRoom)
        Dim oProp As STM.Objects.PropertyBag
        oProp = New STM.Objects.PropertyBag

        Dim sPath As String
        sPath = APPSETTINGS.StudentInstallPath
        If sPath.Length > 0 AndAlso Not sPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            sPath &= System.IO.Path.DirectorySeparatorChar
        End If

        ' The classroom layout name comes from the current class name in the model.
        SetClassroomProperty(PN_LAYOUTNAME, APPMODEL.ClassName)

        'Text-To-Speech
        If APPMODEL.TextToSpeechLicenseAvailable Then
            ' Text-to-speech settings are written only when its licence is present. Without the
            ' licence these properties are simply not set here.
            SetClassroomProperty(PN_TTS_SPEECHRATE, APPMODEL.TTSPlaybackRate, True, True)
            SetClassroomProperty(PN_TTS_BOOKMARKS, APPMODEL.TTSAutomaticBookmarks, True, True)
            SetClassroomProperty(PN_TTS_SUBTITLES, APPMODEL.TTSAutomaticSubtitles, True, True)
            SetClassroomProperty(PN_TTS_VOICE, APPMODEL.TTSVoice, True, True)
            SetClassroomProperty(PN_TTS_BEEP_PROPERTY, APPMODEL.TTSBeep, True, True)
            SetClassroomProperty(PN_TTS_SILENCE_PROPERTY, APPMODEL.TTSSilence, True, True)
            SetClassroomProperty(PN_TTS_SILENCE_FACTOR_PROPERTY, APPMODEL.TTSSilenceFactor, True, True)
        End If

        ' The bag holds defaults that release the screen, keyboard and mouse locks and turn chat
        ' off. All four are sent in a single SetState call.
        oProp.SetProperty(PN_CHAT_ENABLED, False)
        oProp.SetProperty(STM.Names.Workstation.LockScreen._Path, False)
        oProp.SetProperty(STM.Names.Workstation.LockKeyboard._Path, False)
        oProp.SetProperty(STM.Names.Workstation.LockMouse._Path, False)
        ' These flags are set on the bag before SetState so they travel with the four values
        ' above. Inherit and SessionsInherit let the values pass on to lower levels.
        oProp.Inherit = True
        oProp.SessionsInherit = True
        oProp.MachineLevel = True
        ' oClassroom is passed both as the target and as the second argument of SetState. This is
        ' the only place in the method where the parameter is used.
        m_STM.CommonOperations.SetState(oClassroom, oClassroom, oProp)

        ' The licence-derived values written below, namely ProductID, ModuleInfo and the later
        ' checks, are read only after this call returns, so they must stay after it.
        APPMODEL.Controller.WaitModuleLicenses(10000)

        SetClassroomProperty(PN_PRODUCTID, APPMODEL.License.ProductID)
        SetClassroomProperty(PN_MODULEINFO, APPMODEL.ModuleInfo)
        ' Screen-transfer display options are passed with the same two extra True arguments as the
        ' text-to-speech settings.
        SetClassroomProperty(PN_SCREENTR_FULLSCREEN, APPMODEL.ScreenTransferFullScreen, True, True)
        SetClassroomProperty(PN_SCREENTR_STAYONTOP, APPMODEL.ScreenTransferStayOnTop, True, True)

        If APPMODEL.PronounceAvailable Then
            ' This block writes through MySTM and reads from m_oModel rather than APPMODEL. It is
            ' guarded by PronounceAvailable, so no pronunciation properties are written when the
            ' feature is absent.
            MySTM.SetClassroomProperty(PN_PRONOUNCE_CLIENTFEATURE, m_oModel.PronounceClientFeature)
            MySTM.SetClassroomProperty(PN_PRONOUNCE_LIC_NAME, m_oModel.PronounceLicenceName)
            MySTM.SetClassroomProperty(PN_PRONOUNCE_LIC_HOLDER, m_oModel.PronounceLicenseHolder)
        End If

        ' Copies the licence product ID into the current-user store. It runs last, after the
        ' licence wait, so it receives the same value that was written to the classroom.
        RegCURRENTUSER.InstalledProduct = APPMODEL.License.ProductID
    End Sub
End Class
