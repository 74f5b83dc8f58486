' Runs a tutor-side system test window against the session that was active when it opened. Load
' captures that session in TestSession and a sorted snapshot of its accepted users in sStuds;
' every test below reads those two fields. Each tab's test is a start/stop checkbox that logs a
' header to APPLOG, then a timer-driven loop: Timer1 plays and ends the session, tmrAudiotest and
' tmrStudAudioTest cycle the audio channels, and tmrThumbnailTest toggles thumbnails. Stopping a
' test logs the loop count and elapsed time. Student and connection callbacks append lines to
' rtxtStuds, and a lost connection disables the test timers.
#Region "Imports"

Imports STM
Imports BrandPridelio.TutorCommon
Imports CMCCommon
Imports System.Runtime.InteropServices
Imports GUICommon.GUIGraphicsLib
Imports Tutor400.ThumbNailManager
Imports GUICommon.clsUIConnector

#End Region

Partial Public Class frmSystemTest
    Inherits System.Windows.Forms.Form

#Region "Test window methods"

    ''' <summary>
    ''' Sets SystemTestActive before anything else and the Closed handler clears it again. Missing
    ''' activity, audio source or audio source file counts as a problem: the player-response test is
    ''' then unchecked and disabled, and the file name is cleared.
    ''' </summary>
    Private Sub frmSystemTest_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        APPMODEL.SystemTestActive = True

        Dim bProblem As Boolean
        Dim oStud As clsUser

        TestSession = APPMODEL.ActiveSession
        If TestSession.Activity IsNot Nothing Then lblActivity.Text = TestSession.Activity.Name
        lblSession.Text = "Session " & TestSession.Label

        ' Each track checkbox is enabled only when the activity already records that track, so the
        ' test can switch a recorded track off but cannot add one.
        If TestSession.Activity IsNot Nothing Then
            chkStudTrack.Checked = TestSession.Activity.RecordStudentTrack
            chkRecProgTrack.Checked = TestSession.Activity.RecordMasterTrack

            chkStudTrack.Enabled = TestSession.Activity.RecordStudentTrack
            chkRecProgTrack.Enabled = TestSession.Activity.RecordMasterTrack
            chkCollectMasterTrack.Checked = chkRecProgTrack.Checked
            chkCollectStudTrack.Checked = chkStudTrack.Checked
        Else
            bProblem = True
        End If
        If TestSession.AudioSource Is Nothing Then
            bProblem = True
        Else
            If TestSession.AudioSourceFile IsNot Nothing Then
                m_sFileFullname = TestSession.AudioSourceFile.FullName
                lblTestFile.Text = m_sFileFullname
            Else
                bProblem = True
            End If
            lblMediaSource.Text = TestSession.AudioSource.Name
        End If
        If bProblem Then
            chkPlayerResponse.Checked = False
            chkPlayerResponse.Enabled = False
            m_sFileFullname = ""
        End If
        ' sStuds is filled once here and never refreshed in this class; later joins only add text
        ' to rtxtStuds, so the loops keep working on this snapshot.
        sStuds = TestSession.Controller.GetAcceptedUsers
        m_iAutoScanOrder = APPMODEL.TutorPreference.AutoScanOrder
        sStuds = Sort_UsersList(sStuds, m_iAutoScanOrder)

        lblStudCount.Text = sStuds.Count

        For Each oStud In sStuds.Values
            rtxtStuds.Text = rtxtStuds.Text & oStud.Name & "  " & oStud.ID.ToString & "  " & oStud.STMUser.ToString & vbNewLine
        Next

        ' SnapShotInterval is held in milliseconds and shown in seconds, e.g. 5000 is shown as 5.
        lnkSnapshotInterval.Text = LOCAL.Text("PREFS_SNAPSHOT_INTERVAL", "Snapshot update interval / seconds =") & _
             "  " & (APPMODEL.SnapShotInterval / 1000.0).ToString
        ' An empty collection path disables both the collect checkbox and the link, so the
        ' placeholder text is never handed to Process.Start by the link handler.
        chkCollect.Enabled = APPMODEL.StudentFilesCollectionPath.Length > 0
        lnkCollectionFolder.Enabled = APPMODEL.StudentFilesCollectionPath.Length > 0
        lnkCollectionFolder.Text = IIf(APPMODEL.StudentFilesCollectionPath.Length > 0, APPMODEL.StudentFilesCollectionPath, "Collection folder not defined")
        APPLOG.WriteLine()
        APPLOG.WriteLine("---- System test window opened ----")
        APPLOG.WriteLine("Student scan order           " & m_iAutoScanOrder.ToString & " = " & m_iAutoScanOrder)
        tmrMemory.Enabled = True
    End Sub

    Private Sub frmSystemTest_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        APPMODEL.SystemTestActive = False
        APPLOG.WriteLine("---- System test window closed ----")
        APPLOG.WriteLine()
    End Sub

    ''' <summary>
    ''' Unlike the other student callbacks, this one has no null or session check and logs every
    ''' joining user.
    ''' </summary>
    Public Sub StudentJoined(ByVal oStud As clsUser)
        rtxtStuds.Text = rtxtStuds.Text & oStud.Name & "  " & oStud.ID.ToString & "  --> CONNECTED" & "   Time: " & Now.ToShortDateString & " " & Now.ToShortTimeString & vbNewLine
    End Sub

    ''' <summary>
    ''' Ignores users of other sessions. The loop number logged comes from the counter of the
    ''' selected tab, matched by TabIndex; any index not listed leaves iLoop at 0.
    ''' </summary>
    Public Sub StudentLeft(ByVal oStud As clsUser)
        If oStud Is Nothing OrElse oStud.Session.ID <> TestSession.ID Then
            Exit Sub
        End If
        Dim iLoop As Integer
        Select Case TabControl1.SelectedTab.TabIndex
            Case 0
                iLoop = m_iActivityLoop
            Case 1
                iLoop = m_iAudioLoop
            Case 2
                iLoop = m_iThumbLoop
            Case 3
                iLoop = m_iResponseLoop
            Case 5
                iLoop = m_iMonitorViewTestLoop
        End Select
        rtxtStuds.Text = rtxtStuds.Text & oStud.Name & "  " & oStud.ID.ToString & "  --> DISCONNECTED" & "   Time: " & Now.ToShortDateString & " " & Now.ToShortTimeString & "    Loop: " & iLoop.ToString & vbNewLine
        ' On the monitor-view tab the timer is paused while the student is removed from
        ' MonitorViewTestStudents. It resumes only if students remain; when the last one leaves,
        ' the start checkbox is unchecked and the timer stays off.
        If TabControl1.SelectedTab.TabIndex = 4 Then
            If MonitorViewTestStudents.ContainsKey(oStud.ID.ToString) Then
                tmrMonitorViewTest.Enabled = False
                MonitorViewTestStudents.Remove(oStud.ID.ToString)
                If MonitorViewTestStudents.Count = 0 Then
                    APPLOG.WriteLine("- SystemTest - MonitorView test ended <- NO STUDENTS TO MONITOR ")
                    chkMonitorViewTestStart.Checked = False
                    Exit Sub
                Else
                    tmrMonitorViewTest.Enabled = True
                End If
            End If
        End If
    End Sub

    Public Sub StudentJoinedSession(ByVal oStud As clsUser)
        If oStud Is Nothing OrElse oStud.Session.ID <> TestSession.ID Then
            Exit Sub
        End If
        rtxtStuds.Text = rtxtStuds.Text & oStud.Name & "  " & oStud.ID.ToString & "  --> JOINED SESSION" & " Time: " & Now.ToShortDateString & " " & Now.ToShortTimeString & vbNewLine

    End Sub

    ''' <summary>
    ''' Only a null check is made here, so users leaving any session are logged.
    ''' </summary>
    Public Sub StudentLeftSession(ByRef oStud As clsUser)
        If oStud Is Nothing Then
            Exit Sub
        End If
        rtxtStuds.Text = rtxtStuds.Text & oStud.Name & "  " & oStud.ID.ToString & "  --> LEFT SESSION" & " Time: " & Now.ToShortDateString & " " & Now.ToShortTimeString & vbNewLine

    End Sub

    ''' <summary>
    ''' Acts only on a disconnect. The timers are stopped, but the start checkboxes keep their
    ''' checked state and "Stop" caption.
    ''' </summary>
    Public Sub ConnectionChanged(bConnected As Boolean)
        If bConnected = False Then
            rtxtStuds.Text = rtxtStuds.Text & "Tutor DISCONNECTED" & " ---> " & "Testing ENDED" & vbNewLine
            APPLOG.WriteLine()
            APPLOG.WriteLine("- SystemTest - Tutor DISCONNECTED" & " ---> " & "Testing ENDED")
            Timer1.Enabled = False
            tmrAudiotest.Enabled = False
            tmrResponseTest.Enabled = False
            tmrStudAudioTest.Enabled = False
            tmrThumbnailTest.Enabled = False
            tmrMonitorViewTest.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Lets other code read whether the student-file collection box is ticked.
    ''' </summary>
    Public ReadOnly Property CollectEnabled() As Boolean
        Get
            Return chkCollect.Checked
        End Get
    End Property

#End Region
#Region "Activity test"

    ''' <summary>
    ''' Start logs the configuration, records the start time, then makes the first session
    ''' transition through ActivityTestLoop. Stop ends a running session and logs the loop count and
    ''' elapsed time.
    ''' </summary>
    Private Sub chkStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStart.CheckedChanged
        Dim oStud As clsUser
        Dim sTemp As String
        Dim dTmp As Date
        Dim sTimeDay As String = ""

        APPLOG.WriteLine("Activity test start/stop button pressed")

        If chkStart.Checked Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/Activity test started ####")
            APPLOG.WriteLine("Session:               " & TestSession.Label & "  ID: " & TestSession.ID.ToString)
            APPLOG.WriteLine("Activity:              " & lblActivity.Text)
            APPLOG.WriteLine("Media source:          " & lblMediaSource.Text)
            APPLOG.WriteLine("Record program track:  " & chkRecProgTrack.Checked.ToString.ToUpper)
            APPLOG.WriteLine("Record student track:  " & chkStudTrack.Checked.ToString.ToUpper)
            APPLOG.WriteLine("Media source:          " & lblMediaSource.Text)
            APPLOG.WriteLine("ON Interval            " & txtInterval.Text & "s")
            APPLOG.WriteLine("OFF Interval           " & txtIntervalOFF.Text & "s")
            APPLOG.WriteLine("Students count:        " & sStuds.Count.ToString)
            For Each oStud In sStuds.Values
                sTemp = oStud.ID.ToString
                sTemp = sTemp.PadRight(9)
                APPLOG.WriteLine("ID: " & sTemp & "  Name: " & oStud.Name & "  " & oStud.STMUser.ToString)
            Next
            chkStart.Text = "Stop"
            chkStart.BackColor = Color.Pink
            dTmp = New Date(Now.Ticks)
            m_sActivityTestStarted = dTmp.ToShortTimeString & "   " & dTmp.ToShortDateString
            lblActivityStarttime.Text = "Test started:  " & m_sActivityTestStarted
            ' Start ticks kept for the elapsed-time calculation on Stop.
            l_lActivityTestStart = Now.Ticks
            ' Writes the checkbox choices into the real activity object, so the recording settings
            ' stay changed after the test ends.
            TestSession.Activity.RecordMasterTrack = chkRecProgTrack.Checked
            TestSession.Activity.RecordStudentTrack = chkStudTrack.Checked
            ' The loop counter starts at 0 and ActivityTestLoop raises it only when it starts a
            ' session.
            m_iActivityLoop = 0
            Call ActivityTestLoop()

        Else
            chkStart.Text = "Start"
            chkStart.BackColor = Color.Transparent
            ' With bEnd set, an already ended session is left alone; a playing session is ended
            ' through the normal ending branch.
            Call ActivityTestLoop(True)
            ' ActivityTestLoop re-enables Timer1 before it returns when the OFF box holds an
            ' interval, so the timer has to be stopped again here or the session would keep
            ' cycling after Stop.
            Timer1.Enabled = False
            ' Duration makes the span positive. Days are prefixed only from one full day upward,
            ' e.g. 90061 seconds gives "1 Days  01:01:01".
            Dim oTS As New TimeSpan(Now.Ticks - l_lActivityTestStart)
            If oTS.Duration.Days > 0 Then
                sTimeDay = oTS.Duration.Days.ToString & " Days  "
            End If
            m_sActivityTestTime = sTimeDay & oTS.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & oTS.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & oTS.Duration.Seconds.ToString.PadLeft(2, "0"c)
            lblActivityStarttime.Text = "Test time:  " & m_sActivityTestTime

            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test loops:   " & m_iActivityLoop)
            APPLOG.WriteLine("Test started: " & m_sActivityTestStarted)
            APPLOG.WriteLine("Test time:    " & m_sActivityTestTime)
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("##### SystemTest/Activity test ended ####")
            APPLOG.WriteLine()
        End If
    End Sub

    ''' <summary>
    ''' Flips the session between playing and ended according to m_iActState. After a start the ON
    ''' interval is used, after an end the OFF interval. Val of the box text times 1000 gives
    ''' milliseconds, e.g. "2.5" gives 2500; empty or non-numeric text gives 0, so the timer is not
    ''' restarted and the session stays in its new state.
    ''' </summary>
    Private Sub ActivityTestLoop(Optional ByVal bEnd As Boolean = False)
        If bEnd = True Then
            If m_iActState = GUICommon.Enums.SessionStates.e_EndOfSession Then
                Exit Sub
            End If
        End If
        ' Timer1 is disabled first so no tick fires during the state change and a zero interval
        ' leaves it stopped.
        Timer1.Enabled = False
        Dim iInterval As Integer
        ' The first call after Start begins a session only when m_iActState already holds
        ' e_EndOfSession; otherwise it ends one first.
        If m_iActState = GUICommon.Enums.SessionStates.e_EndOfSession Then
            m_iActivityLoop += 1
            APPLOG.WriteLine()
            APPLOG.WriteLine("- SystemTest - Starting activity " & "LOOP: " & m_iActivityLoop)
            TestSession.State = GUICommon.Enums.SessionStates.e_Pla
            lblCurLoop.Text = "Current loop:  " & m_iActivityLoop
            lblSesState.Text = "Session  STARTED"
            m_iActState = GUICommon.Enums.SessionStates.e_Pla
            iInterval = CInt(Val(txtInterval.Text) * 1000)
        Else
            APPLOG.WriteLine()
            APPLOG.WriteLine("- SystemTest - Ending activity " & " LOOP:  " & m_iActivityLoop)
            TestSession.State = GUICommon.Enums.SessionStates.e_EndOfSession
            lblCurLoop.Text = "Current loop:  " & m_iActivityLoop
            lblSesState.Text = "Session  ENDED"
            m_iActState = GUICommon.Enums.SessionStates.e_EndOfSession
            iInterval = CInt(Val(txtIntervalOFF.Text) * 1000)
        End If
        If iInterval > 0 Then
            Timer1.Interval = iInterval
            Timer1.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Each tick makes the next flip; with ON 10 and OFF 5 the session plays for 10 s and stays
    ''' ended for 5 s, repeatedly.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Call ActivityTestLoop()
    End Sub


#End Region
#Region "Audio test"
    ''' <summary>
    ''' Stop switches off whichever channel the state machine left on, so no AllCall, SessionCall,
    ''' monitor or intercom stays open. It then disables both audio timers.
    ''' </summary>
    Private Sub chkAudiotestStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAudiotestStart.CheckedChanged
        Dim oStud As clsUser
        Dim sTemp As String
        Dim dTmp As Date

        If chkAudiotestStart.Checked Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/Audio test started ####")
            APPLOG.WriteLine("Session:        " & TestSession.Label & "  ID: " & TestSession.ID.ToString)
            APPLOG.WriteLine(chkAllCall.Text & "                     = " & chkAllCall.Checked.ToString)
            APPLOG.WriteLine(chkSessionCall.Text & "                = " & chkSessionCall.Checked.ToString)
            APPLOG.WriteLine(chkStudMonitor.Text & " = " & chkStudMonitor.Checked.ToString)
            APPLOG.WriteLine(chkAll_IsHidden.Text & "      = " & chkAll_IsHidden.Checked.ToString)
            APPLOG.WriteLine("Interval:       " & txtAudiotestInterval.Text & "s")
            APPLOG.WriteLine("Students count: " & sStuds.Count.ToString)
            For Each oStud In sStuds.Values
                sTemp = oStud.ID.ToString
                sTemp = sTemp.PadRight(9)
                APPLOG.WriteLine("ID: " & sTemp & "  Name: " & oStud.Name & "  " & oStud.STMUser.ToString)
            Next
            dTmp = New Date(Now.Ticks)
            m_sAudioTestStarted = dTmp.ToShortTimeString & "   " & dTmp.ToShortDateString
            lblAudioStarttime.Text = "Test started:  " & m_sAudioTestStarted
            l_lAudioTestStart = Now.Ticks
            chkAudiotestStart.Text = "Stop"
            chkAudiotestStart.BackColor = Color.Pink
            Call AudioTestLoop()
        Else
            chkAudiotestStart.Text = "Start"
            chkAudiotestStart.BackColor = Color.Transparent
            Select Case AudioTestState
                Case AudioTestStates.AllCall_ON
                    MySTM.AllCall(False)
                Case AudioTestStates.SessionCall_ON
                    MySTM.SessionCall(TestSession, False)
                Case AudioTestStates.StudentTest
                    ' A student channel can be open only while tmrStudAudioTest is running with a
                    ' current student.
                    If tmrStudAudioTest.Enabled AndAlso m_oCurStud IsNot Nothing Then
                        If StudAudioTestState = StudAudioTestStates.Monitor_ON Then MySTM.Monitor(m_oCurStud, False)
                        If StudAudioTestState = StudAudioTestStates.Discuss_ON Then MySTM.Intercom(m_oCurStud, False)
                    End If
            End Select
            tmrAudiotest.Enabled = False
            tmrStudAudioTest.Enabled = False
            Dim oTS As New TimeSpan(Now.Ticks - l_lAudioTestStart)
            ' Unlike the activity test, no day count is shown, so Hours restarts after 24 hours.
            m_sAudioTestTime = oTS.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & oTS.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & oTS.Duration.Seconds.ToString.PadLeft(2, "0"c)
            lblAudioStarttime.Text = "Test time:  " & m_sAudioTestTime

            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test loops:   " & m_iAudioLoop)
            APPLOG.WriteLine("Test started: " & m_sAudioTestStarted)
            APPLOG.WriteLine("Test time:    " & m_sAudioTestTime)
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("##### SystemTest/Audio test ended ####")
            APPLOG.WriteLine()
        End If
    End Sub

    ''' <summary>
    ''' Every start resets the loop to 1 and opens AllCall. Both timers get the same interval, but
    ''' tmrStudAudioTest is enabled only by TestStudAudio. With a zero interval AllCall stays on
    ''' until Stop.
    ''' </summary>
    Private Sub AudioTestLoop()
        m_iAudioLoop = 1
        APPLOG.WriteLine()
        APPLOG.WriteLine("- SystemTest - Starting audio " & "LOOP: " & "1")
        MySTM.AllCall(True)
        lblAuditestStatus.Text = "AllCall ON"
        lblAuditestCounter.Text = "Current loop:  1"
        AudioTestState = AudioTestStates.AllCall_ON
        Dim iAudioInterval As Integer = CInt(Val(txtAudiotestInterval.Text) * 1000)
        If iAudioInterval > 0 Then
            tmrAudiotest.Interval = iAudioInterval
            tmrAudiotest.Enabled = True
            tmrStudAudioTest.Interval = iAudioInterval
        End If
    End Sub


    ''' <summary>
    ''' Each tick performs the action that leaves the current state: AllCall_ON to AllCall_OFF to
    ''' SessionCall_ON, then to StudentTest when student monitoring is ticked, else to
    ''' SessionCall_OFF. SessionCall_OFF begins the next loop with AllCall on.
    ''' </summary>
    Private Sub tmrAudiotest_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAudiotest.Tick
        Dim oStud As clsUser
        Dim Nextstate As AudioTestStates

        Nextstate = AudioTestState
        Select Case AudioTestState
            Case AudioTestStates.AllCall_ON
                MySTM.AllCall(False)
                lblAuditestStatus.Text = "AllCall OFF"
                Nextstate = AudioTestStates.AllCall_OFF
            Case AudioTestStates.SessionCall_OFF
                m_iAudioLoop += 1
                lblAuditestCounter.Text = "Current loop:  " & m_iAudioLoop
                APPLOG.WriteLine()
                APPLOG.WriteLine("- SystemTest - Starting audio " & "LOOP: " & m_iAudioLoop)
                MySTM.AllCall(True)
                lblAuditestStatus.Text = "AllCall ON"
                Nextstate = AudioTestStates.AllCall_ON
            Case AudioTestStates.AllCall_OFF
                MySTM.SessionCall(TestSession, True)
                lblAuditestStatus.Text = "SessionCall ON"
                Nextstate = AudioTestStates.SessionCall_ON
            Case AudioTestStates.SessionCall_ON
                MySTM.SessionCall(TestSession, False)
                lblAuditestStatus.Text = "SessionCall OFF"
                If chkStudMonitor.Checked Then
                    Nextstate = AudioTestStates.StudentTest
                Else
                    Nextstate = AudioTestStates.SessionCall_OFF
                End If
            ' Picks the next student round-robin: the index is raised before use and wraps to 0 at
            ' the count, e.g. with 3 students index 2 becomes 3, which wraps to 0. An accepted
            ' student hands control to tmrStudAudioTest while the state stays StudentTest;
            ' otherwise the student is skipped and the cycle restarts.
            Case AudioTestStates.StudentTest
                If chkStudMonitor.Checked = False Or sStuds.Count = 0 Then
                    Nextstate = AudioTestStates.SessionCall_OFF
                Else
                    m_iStudentAudioTestLoop += 1
                    If m_iStudentAudioTestLoop >= sStuds.Count Then
                        m_iStudentAudioTestLoop = 0
                    End If
                    oStud = sStuds.Values(m_iStudentAudioTestLoop)
                    If oStud.Accepted = True Then
                        TestStudAudio(oStud)
                    Else
                        Nextstate = AudioTestStates.SessionCall_OFF
                    End If
                End If
        End Select
        ' When ticked, every tick reads is_hidden and writes its opposite, so the classroom
        ' property alternates on each step of the cycle.
        If chkAll_IsHidden.Checked = True Then
            If CBool(MySTM.GetClassroomProperty("is_hidden")) = True Then
                APPLOG.WriteLine("Changing is_hidden to all    Value: " & True.ToString)
                If MySTM.SetClassroomProperty("is_hidden", False, True, True) Then
                    APPLOG.WriteLine("Changing is_hidden to all done")
                Else
                    APPLOG.WriteLine("Changing is_hidden to all FAILED")
                End If

            Else
                APPLOG.WriteLine("Changing is_hidden to all    Value: " & False.ToString)
                If MySTM.SetClassroomProperty("is_hidden", True, True, True) Then
                    APPLOG.WriteLine("Changing is_hidden to all done")
                Else
                    APPLOG.WriteLine("Changing is_hidden to all FAILED")
                End If

            End If
        End If
        ' The new state is stored last, so the is_hidden toggle runs whatever the transition was.
        AudioTestState = Nextstate
    End Sub

    ''' <summary>
    ''' Pauses the main timer while one student is tested. Refresh paints the label at once, before
    ''' the Monitor call runs on the UI thread.
    ''' </summary>
    Private Sub TestStudAudio(ByVal oStud As clsUser)
        tmrAudiotest.Enabled = False
        lblAuditestStatus.Text = "Monitor ON     " & oStud.Name
        lblAuditestStatus.Refresh()
        MySTM.Monitor(oStud, True)
        StudAudioTestState = StudAudioTestStates.Monitor_ON
        m_oCurStud = oStud
        tmrStudAudioTest.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs the four steps monitor off, intercom on, intercom off, then hand back. The last step
    ''' sets SessionCall_OFF and restarts tmrAudiotest, so its next tick opens a new loop. Without a
    ''' current student a tick does nothing.
    ''' </summary>
    Private Sub tmrStudAudioTest_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStudAudioTest.Tick

        If m_oCurStud Is Nothing Then
            Exit Sub
        Else
            Select Case StudAudioTestState
                Case StudAudioTestStates.Monitor_ON
                    MySTM.Monitor(m_oCurStud, False)
                    lblAuditestStatus.Text = "Monitor OFF    " & m_oCurStud.Name
                    StudAudioTestState = StudAudioTestStates.Monitor_OFF
                Case StudAudioTestStates.Monitor_OFF
                    MySTM.Intercom(m_oCurStud, True)
                    lblAuditestStatus.Text = "Discuss ON     " & m_oCurStud.Name
                    StudAudioTestState = StudAudioTestStates.Discuss_ON
                Case StudAudioTestStates.Discuss_ON
                    MySTM.Intercom(m_oCurStud, False)
                    lblAuditestStatus.Text = "Discuss OFF    " & m_oCurStud.Name
                    StudAudioTestState = StudAudioTestStates.Discuss_OFF
                Case StudAudioTestStates.Discuss_OFF
                    tmrStudAudioTest.Enabled = False
                    AudioTestState = AudioTestStates.SessionCall_OFF
                    tmrAudiotest.Enabled = True
            End Select
        End If
    End Sub

#End Region
#Region "Snapshot test"

    ''' <summary>
    ''' Opens the collection path through the shell; a failure is logged and not raised.
    ''' </summary>
    Private Sub lnkCollectionFolder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
        Handles lnkCollectionFolder.LinkClicked
        Try
            Process.Start(lnkCollectionFolder.Text)
        Catch ex As Exception
            LogException(ex)
        End Try
    End Sub

#End Region
#Region "Thumbnail test"

    ''' <summary>
    ''' Start clears the report, marks every student with Long.MinValue as "no response yet" and
    ''' calls the tick handler directly so the first toggle happens at once; the timer runs only for
    ''' an interval above zero. Stop builds the report by prepending lines, so students appear in
    ''' reverse sStuds order below the header.
    ''' </summary>
    Private Sub chkThumbnail_CheckedChanged(sender As Object, e As EventArgs) Handles chkThumbnail.CheckedChanged
        Dim oStud As clsUser
        Dim sTemp As String
        Dim sThumb As String
        Dim sTotalTime As String
        Dim oTS As TimeSpan
        Dim dTmp As Date
        If chkThumbnail.Checked Then
            txtThumbNail.Text = ""
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/ThumbNail test started ####")
            APPLOG.WriteLine("Session:        " & TestSession.Label & "  ID: " & TestSession.ID.ToString)
            APPLOG.WriteLine("Students count: " & sStuds.Count.ToString)
            For Each oStud In sStuds.Values
                ' Long.MinValue is checked on Stop to print "no response" for this student.
                oStud.Systest_ThumbResponseMAX = Long.MinValue
                sTemp = oStud.ID.ToString
                sTemp = sTemp.PadRight(9)
                APPLOG.WriteLine(" ID: " & sTemp & "  Name: " & oStud.Name & "  " & oStud.STMUser.ToString)
            Next
            chkThumbnail.Text = "Stop"
            chkThumbnail.BackColor = Color.Pink
            dTmp = New Date(Now.Ticks)
            m_sThumbTestStarted = dTmp.ToShortTimeString & "   " & dTmp.ToShortDateString
            lblThumbStarttime.Text = "Test started:  " & m_sThumbTestStarted
            m_iThumbLoop = 0
            m_lThumbNailStartTime = Now.Ticks
            tmrThumbnailTest_Tick(Nothing, Nothing)
            Dim iThumbnailInterval As Integer = CInt(Val(txtThumbnailInterval.Text) * 1000)
            If iThumbnailInterval > 0 Then
                tmrThumbnailTest.Interval = iThumbnailInterval
                tmrThumbnailTest.Enabled = True
            End If
        Else
            chkThumbnail.Text = "Start"
            chkThumbnail.BackColor = Color.Transparent
            tmrThumbnailTest.Enabled = False
            oTS = New TimeSpan(Now.Ticks - m_lThumbNailStartTime)
            sTotalTime = oTS.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & oTS.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & oTS.Duration.Seconds.ToString.PadLeft(2, "0"c)
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test loops:   " & m_iThumbLoop)
            APPLOG.WriteLine("Test started: " & m_sThumbTestStarted)
            APPLOG.WriteLine("Test time:    " & sTotalTime)

            txtThumbNail.Text = "----------------------------------------------------------" & vbNewLine & txtThumbNail.Text
            For Each oStud In sStuds.Values
                ' Systest_ThumbResponseMAX is read as ticks, so TimeSpan turns it straight into a
                ' duration.
                oTS = New TimeSpan(oStud.Systest_ThumbResponseMAX)
                sThumb = IIf(oStud.Systest_ThumbResponseMAX = Long.MinValue, "no response", oTS.ToString)
                APPLOG.WriteLine(oStud.ID.ToString & "  " & oStud.Name & "  Thumbnail response time  MAX: " & sThumb)
                txtThumbNail.Text = oStud.Name & "       Response time MAX: " & sThumb & vbNewLine & txtThumbNail.Text
            Next
            ' These prepends run in reverse, so the header reads top-down: dashes, loops, start
            ' time, test time, blank line, then the student lines.
            txtThumbNail.Text = vbNewLine & txtThumbNail.Text
            txtThumbNail.Text = "Test time:       " & sTotalTime & vbNewLine & txtThumbNail.Text
            txtThumbNail.Text = "Test started:   " & m_sThumbTestStarted & vbNewLine & txtThumbNail.Text
            txtThumbNail.Text = "Test loops:     " & m_iThumbLoop & vbNewLine & txtThumbNail.Text
            txtThumbNail.Text = "----------------------------------------------------------" & vbNewLine & txtThumbNail.Text
            APPLOG.WriteLine("------------------------")
            lblThumbStarttime.Text = "Test time:  " & sTotalTime
            APPLOG.WriteLine("##### SystemTest/ThumbNail test ended ####")
            APPLOG.WriteLine()
        End If
    End Sub

    ''' <summary>
    ''' Each tick asks for the opposite of the active session's current thumbnail state; the label
    ''' shows the state requested. Every student gets the same send time and a zeroed receive time,
    ''' so replies can be measured from this moment.
    ''' </summary>
    Private Sub tmrThumbnailTest_Tick(sender As Object, e As EventArgs) Handles tmrThumbnailTest.Tick
        Dim bIsThumb As Boolean
        Dim lNow As Long
        Dim oStud As clsUser
        m_iThumbLoop += 1
        APPLOG.WriteLine()
        APPLOG.WriteLine("- SystemTest - Starting thumbnail " & "LOOP: " & m_iThumbLoop)
        bIsThumb = APPMODEL.ActiveSession.is_thumbnail
        If bIsThumb Then
            APPLOG.WriteLine("Thumbnails are ON -> Send OFF command ")
            lblThumbNailStatus.Text = "Thumbnails:    OFF"
        Else
            APPLOG.WriteLine("Thumbnails are OFF -> Send ON command ")
            lblThumbNailStatus.Text = "Thumbnails:    ON"
        End If
        lNow = Now.Ticks
        For Each oStud In sStuds.Values
            oStud.Systest_ThumbReceiveTime = 0
            oStud.Systest_ThumbSendTime = lNow
        Next
        TestSession.ThumbNailView = Not bIsThumb
        ' The start-delay counter is reset before the command, so every toggle starts from zero.
        APPMODEL.ThumbNailStartDelayCounter = 0
        MySTM.ThumbNail(TestSession, MYWORKSTATION, Not bIsThumb, False)
    End Sub

#End Region

End Class
