' The session tab's activities as the tutor runs them in a connected classroom: each one starts,
' pauses, continues and ends, and the students' state manager state follows.
Imports System.Linq
Imports System.Threading
Imports GUICommon.Enums
Imports Tutor400

<Collection("Tutor400")>
Public Class SessionActivitiesTests

    Private Const LOCKED As Integer = 16777199

    Private Shared ReadOnly Property Ses As clsSession
        Get
            Return TutorState.Model.Sessions("1")
        End Get
    End Property

    <Fact>
    Public Sub ListeningComprehensionStartsPausesContinuesAndEndsWithTheTutorAsSource()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityListeningComprehension)
            SelectSource(oView, 2)
            Click(oView, "btnStartActivity")
            Assert.Equal({1, LOCKED}, {SessionState(), CInt(Student(1).GetSTMProperty("player_locked"))})
            ' The tutor's voice reaches the students through the voice channel.
            Assert.Same(MyWorkstationUser(), Student(1).GetSTMProperty("Audio/ActivitySource"))
            Click(oView, "btnStartActivity")
            Assert.Equal(2, SessionState())
            Assert.Null(Student(1).GetSTMProperty("Audio/ActivitySource"))
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Click(oView, "btnEndActivity")
            Assert.Equal(3, SessionState())
            Assert.Null(Student(1).GetSTMProperty("Audio/ActivitySource"))
        End Using
    End Sub

    <Fact>
    Public Sub SelfAccessFreesThePlayersAnActivityLocked()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityListeningComprehension)
            SelectSource(oView, 2)
            Click(oView, "btnStartActivity")
            Choose(GUIActivityTypes.ActivitySelfAccess)
            Assert.Equal(0, CInt(Student(2).GetSTMProperty("player_locked")))
        End Using
    End Sub

    <Fact>
    Public Sub TelephoneRecordsTheCallsAndCollectsThemAtTheEnd()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityPhone)
            CType(Reach.Get(oView, "chkRecordDiscussion"), CheckBox).Checked = True
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Assert.Equal({LOCKED Xor 32, 1}, {CInt(Student(3).GetSTMProperty("player_locked")), CInt(Student(3).GetSTMProperty("activity_record_mode"))})
            Assert.True(CBool(Student(3).GetSTMProperty("TelephoneAutoAnswer")))
            Click(oView, "btnStartActivity")
            Assert.Equal(2, SessionState())
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Dim sCollected As String = Collect(Sub() Click(oView, "btnEndActivity"))
            Assert.Equal({3, 0}, {SessionState(), CInt(Student(3).GetSTMProperty("player_locked"))})
            Assert.Null(Ses.GetSTMProperty("activity_record_mode"))
            ' The students held the record mode through their session, so it went from them with it.
            Assert.All({1, 2, 3, 4}, Sub(i) Assert.Null(Student(i).GetSTMProperty("activity_record_mode")))
            Assert.Equal("StudentAudioFile 4 Nothing to collect", sCollected)
        End Using
    End Sub

    <Fact>
    Public Sub InterpretingRecordsTheStudentsAndTheProgramWhileRunning()
        Using New SessionActivitiesClassroom
            ' Its first source is the tutor.
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityInterpreting)
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Assert.Equal({True, True}, {CBool(Student(1).GetSTMProperty("player/record")), CBool(Student(1).GetSTMProperty("player/record/voip"))})
            Click(oView, "btnStartActivity")
            Assert.Equal(2, SessionState())
            Assert.False(CBool(Student(1).GetSTMProperty("player/record")))
            Assert.Null(Student(1).GetSTMProperty("player/record/voip"))
            Click(oView, "btnStartActivity")
            Assert.Equal({True, True}, {CBool(Student(1).GetSTMProperty("player/record")), CBool(Student(1).GetSTMProperty("player/record/voip"))})
            Assert.Equal("StudentAudioFile 4 Nothing to collect", Collect(Sub() Click(oView, "btnEndActivity")))
            Assert.Equal(3, SessionState())
            Assert.Null(Student(1).GetSTMProperty("player/record"))
        End Using
    End Sub

    <Fact>
    Public Sub ConferenceInterpretingGivesRolesAndOpensTheDelegatesDiscussion()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityInterpretingSTS)
            Assert.Equal(3, CInt(Student(1).GetSTMProperty("STS/Role")))
            ' No interpreter, no start.
            Assert.False(CType(Reach.Get(oView, "btnStartActivity"), Control).Enabled)
            Click(oView, "btnSelectInterpreters")
            ClickStudent(1)
            Click(oView, "btnSelectInterpreters")
            Click(oView, "btnSelectDelegates")
            ClickStudent(3)
            ClickStudent(4)
            Click(oView, "btnSelectDelegates")
            Assert.Equal({1, 3, 2, 2}, {1, 2, 3, 4}.Select(Function(i) CInt(Student(i).GetSTMProperty("STS/Role"))))
            Assert.Equal({1, 0}, {CInt(Student(1).GetSTMProperty("STS/InterpreterNum")), CInt(Student(2).GetSTMProperty("STS/InterpreterNum"))})
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Assert.Equal(LOCKED Xor 32, CInt(Student(2).GetSTMProperty("player_locked")))
            ' The delegates talk with each other; the interpreter is recorded.
            Assert.Equal({False, False}, {CBool(Student(3).GetSTMProperty("Audio/" & CMCCommon.CMCCommonDefs.CMC_AUDIO_MIC_MUTE)), CBool(Student(4).GetSTMProperty("STS/DelegateMute"))})
            Assert.True(CBool(Student(1).GetSTMProperty("player/record/voip")))
            Click(oView, "btnStartActivity")
            Assert.Equal(2, SessionState())
            Assert.Null(Student(3).GetSTMProperty("Audio/" & CMCCommon.CMCCommonDefs.CMC_AUDIO_MIC_MUTE))
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Collect(Sub() Click(oView, "btnEndActivity"))
            Assert.Equal(3, SessionState())
            Assert.Null(Student(4).GetSTMProperty("STS/DelegateMute"))
        End Using
    End Sub

    <Fact>
    Public Sub DiscussionOpensTheAudioOfEachGroup()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityDiscussion)
            CType(Reach.Get(oView, "rbFixedGroupSize"), RadioButton).Checked = True
            CType(Reach.Get(oView, "txtGroupSize"), TextBox).Text = "2"
            CType(Reach.Get(oView, "chkRecordDiscussion"), CheckBox).Checked = True
            Click(oView, "btnFixed")
            Dim oGroup As clsGroup = CType(Reach.Get(Student(1), "Group"), clsGroup)
            Assert.Same(oGroup, Reach.Get(Student(2), "Group"))
            Assert.NotSame(oGroup, Reach.Get(Student(3), "Group"))
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Assert.Equal({True, True}, {1, 4}.Select(Function(i) CBool(Student(i).GetSTMProperty("Audio/Discussion"))))
            Assert.True(CBool(Student(1).GetSTMProperty("Audio/Record")))
            Click(oView, "btnStartActivity")
            Assert.Equal(2, SessionState())
            Assert.Null(Student(1).GetSTMProperty("Audio/Discussion"))
            Click(oView, "btnStartActivity")
            Assert.True(CBool(Student(4).GetSTMProperty("Audio/Discussion")))
            ' One student's file of each group holds the group's recording.
            Assert.Equal("GroupAudioFile 2 Nothing to collect", Collect(Sub() Click(oView, "btnEndActivity")))
            Assert.Equal(3, SessionState())
            Assert.Null(Student(4).GetSTMProperty("Audio/Discussion"))
            ' Another activity ends the groups.
            Choose(GUIActivityTypes.ActivitySelfAccess)
            Assert.Null(Reach.Get(Student(1), "Group"))
        End Using
    End Sub

    <Fact>
    Public Sub VideoPairingStartsTheWebcamsOfEachPairAndItsButtonPausesAndContinuesIt()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityVideoVocabulary)
            CType(Reach.Get(oView, "txtGroupSize"), TextBox).Text = "2"
            Click(oView, "btnFixed")
            Assert.Same(Reach.Get(Student(3), "Group"), Reach.Get(Student(4), "Group"))
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Assert.Equal({True, True}, {1, 3}.Select(Function(i) CBool(Student(i).GetSTMProperty("Webcam"))))
            Assert.True(CBool(Student(3).GetSTMProperty("Audio/Discussion")))
            ' Its own button pauses and continues it.
            Click(oView, "btnStartActivity")
            Assert.Equal(2, SessionState())
            Click(oView, "btnStartActivity")
            Assert.Equal(1, SessionState())
            Collect(Sub() Click(oView, "btnEndActivity"))
            Assert.Equal(3, SessionState())
            Assert.Null(Student(3).GetSTMProperty("Webcam"))
            Choose(GUIActivityTypes.ActivitySelfAccess)
        End Using
    End Sub

    <Fact>
    Public Sub TheStudentClickedWhileChoosingTheSourceIsTheSessionsSource()
        Using New SessionActivitiesClassroom
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityListeningComprehension)
            SelectSource(oView, 3)
            Assert.False(CType(Reach.Get(oView, "btnStartActivity"), Control).Enabled)
            ClickStudent(2)
            Assert.Same(Student(2), Reach.Get(Ses, "AudioSourceUser"))
            Assert.Equal("student02", CType(Reach.Get(oView, "lblSelectedMedia"), Label).Text)
            Click(oView, "btnStartActivity")
            Assert.Same(Student(2).STMUser, Student(1).GetSTMProperty("Audio/ActivitySource"))
            Click(oView, "btnEndActivity")
        End Using
    End Sub

    ''' <summary>A CD that another session plays leaves the tutor's voice, a student and a video stream.</summary>
    <Fact>
    Public Sub ASourceAnotherSessionHoldsIsNotOffered()
        Using New SessionActivitiesClassroom
            Dim oOther As clsActivityView = Choose(GUIActivityTypes.ActivityListeningComprehension, TutorState.Model.Sessions("2"))
            SelectSource(oOther, 5)
            Dim cbo As ComboBox = CType(Reach.Get(Choose(GUIActivityTypes.ActivityListeningComprehension), "cboxMediaSources"), ComboBox)
            Reach.Call(cbo, "OnDropDown", EventArgs.Empty)
            Assert.Equal({1, 2, 3, 8}, cbo.Items.Cast(Of clsAudioSource).Select(Function(o) o.ID))
        End Using
    End Sub

    ''' <summary>A file chosen as the source is opened to the students' players and plays with the activity.</summary>
    <Fact>
    Public Sub AFileSourceIsOpenedToTheStudentsAndPlaysWithTheActivity()
        Using New SessionActivitiesClassroom
            Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "tutor400-lesson.wav")
            IO.File.WriteAllBytes(sFile, New Byte(43) {})
            Try
                Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityInterpreting)
                ' The file the open dialog gives.
                Ses.AudioSourceFile = New IO.FileInfo(sFile)
                SelectSource(oView, 4)
                Reach.Call(oView, "SetFileAsSource", sFile)
                SessionActivitiesClassroom.Events.Deliver()
                Assert.Equal(sFile, CStr(Student(2).GetSTMProperty("player/file/fileinfo")))
                Click(oView, "btnStartActivity")
                Assert.Equal(NCommon.TEventCall.Start, Ses.GetSTMProperty("Player/EventCall"))
                Click(oView, "btnStartActivity")
                Assert.Equal(NCommon.TEventCall.Pause, Ses.GetSTMProperty("Player/EventCall"))
                Collect(Sub() Click(oView, "btnEndActivity"))
                Assert.Equal(NCommon.TEventCall.Stop, Ses.GetSTMProperty("Player/EventCall"))
            Finally
                IO.File.Delete(sFile)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A call pauses a running activity and its end continues it: the recording line in use when
    ''' the call began comes back, here the line another session's external source needs.
    ''' </summary>
    <Fact>
    Public Sub ACallPausesTheActivityAndItsEndGivesBackTheRecordingLine()
        Using New SessionActivitiesClassroom
            Dim oOther As clsSession = TutorState.Model.Sessions("2")
            TutorState.Model.Controller.ChangeStudentSession(Student(4), "1", "2")
            Dim oCalled As clsActivityView = Choose(GUIActivityTypes.ActivityListeningComprehension, oOther)
            SelectSource(oCalled, 2)
            Click(oCalled, "btnStartActivity")
            Dim oView As clsActivityView = Choose(GUIActivityTypes.ActivityListeningComprehension)
            SelectSource(oView, 7)
            Click(oView, "btnStartActivity")
            Dim oSTM As Object = Reach.Global("MySTM")
            Assert.Equal(1, CInt(oSTM.MixerRecordingLine))
            oSTM.SessionCall(oOther, True)
            Assert.Equal({2, 0}, {SessionState(oOther), CInt(oSTM.MixerRecordingLine)})
            Assert.True(oOther.is_session_call())
            ' While the call lasts, the activity neither continues nor ends.
            Assert.False(CType(Reach.Get(oCalled, "btnStartActivity"), Control).Enabled)
            oSTM.SessionCall(oOther, False)
            Assert.Equal({1, 1}, {SessionState(oOther), CInt(oSTM.MixerRecordingLine)})
            Click(oCalled, "btnEndActivity")
            Click(oView, "btnEndActivity")
        End Using
    End Sub

    ''' <summary>A student who comes into a session takes part in its activity.</summary>
    <Fact>
    Public Sub AStudentMovedIntoTheSessionJoinsItsActivity()
        Using New SessionActivitiesClassroom
            Choose(GUIActivityTypes.ActivityInterpretingSTS)
            Dim oStud As clsUser = Student(4)
            TutorState.Model.Controller.ChangeStudentSession(oStud, "1", "0")
            Assert.Null(oStud.GetSTMProperty("STS/Role"))
            TutorState.Model.Controller.ChangeStudentSession(oStud, "0", "1")
            Assert.Equal(3, CInt(oStud.GetSTMProperty("STS/Role")))
        End Using
    End Sub

    ''' <summary>The activity timer's countdown stands still while the timer is paused.</summary>
    <Fact>
    Public Sub TheCountdownGoesOnAfterAPauseFromWhereItStood()
        Dim oTimer As New clsActivityTimer(New ctrlTimerView) With {.EndTimerAfter = TimeSpan.FromMinutes(10)}
        oTimer.Enabled = True
        oTimer.CountDown = True
        oTimer.Paused = True
        Thread.Sleep(1500)
        oTimer.Paused = False
        Assert.InRange(oTimer.CountdownTimerValue, TimeSpan.FromSeconds(599), TimeSpan.FromMinutes(10))
        oTimer.Enabled = False
    End Sub

    ''' <summary>An extension listed twice in the media extensions file is offered once.</summary>
    <Fact>
    Public Sub AnExtensionListedTwiceIsOfferedOnce()
        Dim sFile As String = IO.Path.GetTempFileName()
        Dim lstExtensions As New Collections.SortedList
        Try
            IO.File.WriteAllLines(sFile, {".mp3", " .mp3", ".wav"})
            Assert.NotNull(clsActivityView.GetSupportedFilesFilter(sFile, lstExtensions))
        Finally
            IO.File.Delete(sFile)
        End Try
        Assert.Equal({".mp3", ".wav"}, lstExtensions.Keys.Cast(Of String))
    End Sub

    Private Sub ClickStudent(ByVal iID As Integer)
        Reach.Get(Student(iID), "View").Student_MouseDown(Nothing, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        SessionActivitiesClassroom.Events.Deliver()
    End Sub

    ''' <summary>
    ''' The collect dialog that an action opens: its type, how many students it collects from and
    ''' the first one's answer, once it collected.
    ''' </summary>
    Private Function Collect(ByVal aAction As Action) As String
        Dim sCollected As String = Nothing
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If TypeOf f Is frmFileCollect AndAlso f.Visible Then
                                         tmr.Stop()
                                         CType(Reach.Get(f, "btnCollect"), Button).PerformClick()
                                         SessionActivitiesClassroom.Events.Deliver()
                                         Dim lst As ListView = CType(Reach.Get(f, "lstStudents"), ListView)
                                         sCollected = CType(f, frmFileCollect).CollectType.ToString & " " & lst.Items.Count & " " & lst.Items(0).SubItems(1).Text.Trim
                                         CType(Reach.Get(f, "btnClose"), Button).PerformClick()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            aAction()
        Finally
            tmr.Dispose()
        End Try
        Return sCollected
    End Function

    Private Shared Function SessionState(Optional ByVal oSes As clsSession = Nothing) As Integer
        Return CInt(If(oSes, Ses).GetSTMProperty("SessionState"))
    End Function

    Private Shared Function MyWorkstationUser() As Object
        Return Reach.Get(Reach.Global("MYWORKSTATION"), "STMUser")
    End Function

    ''' <summary>The activity chosen in the session tab's list, and its view.</summary>
    Private Shared Function Choose(ByVal iType As Integer, Optional ByVal oSes As clsSession = Nothing) As clsActivityView
        oSes = If(oSes, Ses)
        Dim cbo As ComboBox = CType(Reach.Get(oSes, "View.cboxActivities"), ComboBox)
        For Each oAct As Object In cbo.Items
            If CInt(Reach.Get(oAct, "Type")) = iType Then cbo.SelectedItem = oAct
        Next
        Dim oView As clsActivityView = CType(Reach.Get(oSes, "Controller.ActivityView"), clsActivityView)
        Assert.Equal(iType, CInt(Reach.Get(oView, "ActivityType")))
        Return oView
    End Function

    ''' <summary>The media source of the given ID chosen in the activity's source list.</summary>
    Private Shared Sub SelectSource(ByVal oView As clsActivityView, ByVal iID As Integer)
        Dim cbo As ComboBox = CType(Reach.Get(oView, "cboxMediaSources"), ComboBox)
        For Each oSource As clsAudioSource In cbo.Items
            If oSource.ID = iID Then cbo.SelectedItem = oSource
        Next
        Assert.Equal(iID, CType(Reach.Get(oView, "Session.AudioSource"), clsAudioSource).ID)
    End Sub

    Private Shared Function Student(ByVal iID As Integer) As clsUser
        Return CType(Reach.Get(Ses, "Users"), SortedList(Of String, clsUser))(iID.ToString)
    End Function

End Class

