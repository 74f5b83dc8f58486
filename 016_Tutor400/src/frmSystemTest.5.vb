' Runs interactive system tests against the students of a test session and reports the results to
' text boxes, labels and the application log. The tests measure thumbnail, property and player
' response times, cycle monitoring and optional intercom through the students, and step the mixer
' playback volume. Each test is started and stopped by a checkbox or button: the handler runs one
' round at once and then arms a Windows Forms timer whose Tick repeats the round. The send side
' stamps Now.Ticks on clsUser fields; the public ResponseReceived methods later subtract those
' stamps from the receive stamps and keep per-student minimum and maximum times. State that spans
' calls is kept in form fields and in Static locals, which keep their values from one test run to
' the next.
Partial Public Class frmSystemTest
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "
#End Region

    ' ********************************************************
    '   FIELDS
    ' ********************************************************
    
    '   Thumbnail test
    Public Sub ThumbNailResponseReceived(ByVal oStud As clsUser, ByVal bStart As Boolean)
        ' Static, so this count of displayed thumbnail lines lives for the life of the form and is
        ' separate from the counter in PropertyResponseReceived.
        Static m_iThumbResponseRef As Integer
        ' Responses that arrive after the thumbnail timer is switched off are dropped without
        ' updating the maximum or the display.
        If tmrThumbnailTest.Enabled = False Then Exit Sub
        ' Callers may be on another thread; the call is re-posted to the UI thread with the same
        ' arguments, and the re-entered call takes the normal path below.
        If APPVIEW.InvokeRequired Then
            Dim args() As Object = {oStud, bStart}
            APPVIEW.BeginInvoke(New ThumbNailResponseReceived_Delegate(AddressOf ThumbNailResponseReceived), args)
            Exit Sub
        End If
        Try
            ' Both stamps are in ticks of 100 ns, so the difference can go straight into a
            ' TimeSpan. The receive stamp must already be on oStud when this is called.
            Dim tResponseTime As Long = oStud.Systest_ThumbReceiveTime - oStud.Systest_ThumbSendTime
            If oStud.Systest_ThumbResponseMAX < tResponseTime Then oStud.Systest_ThumbResponseMAX = tResponseTime
            Dim sResponseTime As String = (New System.TimeSpan(tResponseTime)).ToString
            ' TimeSpan.ToString gives hh:mm:ss.fffffff; the two trims drop a zero hour and then a
            ' zero minute. For 1,500,000 ticks, "00:00:00.1500000" becomes "00:00.1500000" and
            ' then "00.1500000".
            If sResponseTime.StartsWith("00:") Then sResponseTime = sResponseTime.Remove(0, 3)
            If sResponseTime.StartsWith("00:") Then sResponseTime = sResponseTime.Remove(0, 3)

            ' After 100 lines the counter reaches 101, so the box is emptied before the 101st line
            ' is written and the count starts again from zero.
            m_iThumbResponseRef += 1
            If m_iThumbResponseRef > 100 Then
                txtThumbNail.Text = ""
                m_iThumbResponseRef = 0
            End If
            If bStart Then
                ' New lines are put in front of the existing text, so the newest response is
                ' always at the top of the box.
                txtThumbNail.Text = m_iThumbLoop.ToString + " - " + oStud.Name + "  " + sResponseTime + "  ON " + vbNewLine + txtThumbNail.Text
            Else
                txtThumbNail.Text = m_iThumbLoop.ToString + " - " + oStud.Name + "  " + sResponseTime + "  OFF" + vbNewLine + txtThumbNail.Text
            End If
        Catch ex As Exception : LogException(ex)
        End Try
    End Sub

    Private Sub btnThumbtest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThumbtest.Click
        ' A manual round restarts the round counter, adds a blank separator line above earlier
        ' output and runs one timer round at once without enabling the timer.
        m_iThumbLoop = 0
        txtThumbNail.Text = vbNewLine + txtThumbNail.Text
        tmrThumbnailTest_Tick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Checking starts the response test and unchecking ends it and writes the summary. The Static
    ''' locals carry the start time and start ticks from the start call to the stop call.
    ''' </summary>
    Private Sub chkResponseTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkResponseTest.CheckedChanged
        Static m_lStartTicks As Long
        Static m_sstartTime As String
        If chkResponseTest.Checked Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/Response test started ####")
            APPLOG.WriteLine("Session:        " + TestSession.Label + "  ID: " + TestSession.ID.ToString)
            APPLOG.WriteLine("Students count: " + sStuds.Count.ToString)

            Dim oStud As clsUser
            For Each oStud In sStuds.Values
                ' The sentinels make the first measured response replace both the minimum and the
                ' maximum. A student with no recorded response keeps these values, and the summary
                ' then shows them as extreme TimeSpan values.
                oStud.Systest_PropertyResponseMAX = Long.MinValue
                oStud.Systest_PropertyResponseMIN = Long.MaxValue

                oStud.Systest_PlayerResponseMAX = Long.MinValue
                oStud.Systest_PlayerResponseMIN = Long.MaxValue

                Dim sID As String = oStud.ID.ToString
                ' Padding the ID to 9 characters keeps the names in the log aligned in a column.
                sID = sID.PadRight(9)
                APPLOG.WriteLine(" ID: " + sID + "  Name: " + oStud.Name + "  " + oStud.STMUser.ToString)

            Next
            chkResponseTest.Text = "Stop"
            chkResponseTest.BackColor = Color.Pink

            '  starting test
            m_iResponseLoop = 0
            ' Clearing the box here means the display holds only this run's lines. The Static
            ' counter in PropertyResponseReceived is not reset.
            txtResponse.Text = ""
            Dim dNow As DateTime

            dNow = Now
            Dim dStart As New DateTime(dNow.Ticks)
            m_sstartTime = dStart.ToShortTimeString + "   " + dStart.ToShortDateString
            lblResponseStarttime.Text = "Test started:  " + m_sstartTime

            m_lStartTicks = Now.Ticks

            ' The first round runs at once, and the timer then fires every interval. The box holds
            ' seconds, so "2.5" gives 2500 ms. Val returns 0 for empty or non-numeric text, and a
            ' Windows Forms timer refuses an interval below 1, so then the first round runs alone.
            tmrResponseTest_Tick(Nothing, Nothing)
            ' If the interval is 0, the timer is never enabled, so stopping the test only writes
            ' the summary of that one round.
            Dim iResponseInterval As Integer = CInt(Val(txtRespnseInterval.Text) * 1000)
            If iResponseInterval > 0 Then
                tmrResponseTest.Interval = iResponseInterval
                tmrResponseTest.Enabled = True
            End If
        Else
            chkResponseTest.Text = "Start"
            chkResponseTest.BackColor = Color.Transparent
            '   stopping test
            tmrResponseTest.Enabled = False

            ' The duration is measured from the ticks stored at start. Only hours, minutes and
            ' seconds are formatted here, so a whole-day part is not shown, unlike the mixer test.
            Dim oDuration As New TimeSpan(Now.Ticks - m_lStartTicks)
            Dim sDuration As String = oDuration.Duration.Hours.ToString.PadLeft(2, "0"c) + ":" + oDuration.Duration.Minutes.ToString.PadLeft(2, "0"c) + ":" + oDuration.Duration.Seconds.ToString.PadLeft(2, "0"c)

            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test loops:   " & m_iResponseLoop)
            APPLOG.WriteLine("Test started: " + m_sstartTime)
            APPLOG.WriteLine("Test time:    " + sDuration)
            APPLOG.WriteLine("Test file:    " + m_sFileFullname)

            ' Because every line is put in front, the summary is assembled bottom-up. This
            ' separator ends up below the student lines, and the lines from the final prepend come
            ' out on top.
            txtResponse.Text = "----------------------------------------------------------" + vbNewLine + txtResponse.Text

            Dim oStud As clsUser
            For Each oStud In sStuds.Values
                Dim sMIN As String
                Dim sMAX As String

                ' Only the measurements enabled now are reported. Unticking a box during the run
                ' hides results that were already collected.
                If chkPropertyResponse.Checked Then
                    ' visszajelzés minimum ideje
                    sMIN = (New System.TimeSpan(oStud.Systest_PropertyResponseMIN)).ToString
                    ' visszajelzés maximum ideje
                    sMAX = (New System.TimeSpan(oStud.Systest_PropertyResponseMAX)).ToString

                    APPLOG.WriteLine(oStud.ID.ToString + "  " + oStud.Name + "  Property change response time  --> MIN: " + sMIN + "   MAX: " + sMAX)
                    ' Only the maximum goes to the text box. The log line gets both the minimum
                    ' and the maximum.
                    txtResponse.Text = oStud.Name + "  Property change response time MAX: " + sMAX + vbNewLine + txtResponse.Text

                End If
                If chkPlayerResponse.Checked Then
                    ' visszajelzés minimum ideje
                    sMIN = (New System.TimeSpan(oStud.Systest_PlayerResponseMIN)).ToString
                    ' visszajelzés maximum ideje
                    sMAX = (New System.TimeSpan(oStud.Systest_PlayerResponseMAX)).ToString

                    APPLOG.WriteLine(oStud.ID.ToString + "  " + oStud.Name + "  Player response time  --> MIN: " + sMIN + "   MAX: " + sMAX)
                    txtResponse.Text = oStud.Name + "  Player response time MAX: " + sMAX + vbNewLine + txtResponse.Text

                End If
            Next
            '   summary at the end of list
            txtResponse.Text = vbNewLine + txtResponse.Text
            ' These prepends run in reverse of the order on screen. The result reads from top to
            ' bottom: separator, loops, start, time, file, blank line, then the student lines,
            ' with the last student first.
            txtResponse.Text = "Test file:      " + m_sFileFullname + vbNewLine + txtResponse.Text
            txtResponse.Text = "Test time:       " + sDuration + vbNewLine + txtResponse.Text
            txtResponse.Text = "Test started:   " + m_sstartTime + vbNewLine + txtResponse.Text
            txtResponse.Text = "Test loops:     " & m_iResponseLoop & vbNewLine + txtResponse.Text
            txtResponse.Text = "----------------------------------------------------------" + vbNewLine + txtResponse.Text

            APPLOG.WriteLine("------------------------")
            lblResponseStarttime.Text = "Test time:  " + sDuration
            APPLOG.WriteLine("##### SystemTest/Response test ended ####")
            APPLOG.WriteLine()
        End If
    End Sub

    ''' <summary>
    ''' Runs one round of the response test. It is called by the timer, once directly at start, and
    ''' by the manual button. The Static play flag makes player rounds alternate between start and
    ''' stop.
    ''' </summary>
    Private Sub tmrResponseTest_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrResponseTest.Tick
        Static m_bPlayStarted As Boolean
        m_iResponseLoop += 1
        '  PROPERTY SET
        Dim sStud As clsUser
        ' Only accepted students get the property request. Each send time is stamped just before
        ' that student's request, so the measured time covers only that student's round trip.
        For Each sStud In sStuds.Values
            If sStud.Accepted Then
                If chkPropertyResponse.Checked Then
                    sStud.Systest_PropertySendTime = Now.Ticks
                    sStud.SetSTMProperty("test/response", 1, True, False)
                End If
            End If
        Next
        '  PLAYER START/STOP
        If chkPlayerResponse.Checked Then
            '   Saving time of send
            Dim l As Long = Now.Ticks
            ' Player start and stop act on the whole session, so every student gets the same send
            ' stamp, including students who are not accepted.
            For Each sStud In sStuds.Values
                sStud.Systest_PlayerSendTime = l
            Next
            '   start/stop player
            If m_bPlayStarted = False Then
                MySTM.PlayerStart(TestSession)
                m_bPlayStarted = True
            Else
                MySTM.PlayerStop(TestSession, False)
                m_bPlayStarted = False
            End If
        End If
    End Sub

    Private Sub btnTestResponse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestResponse.Click
        m_iResponseLoop = 0
        txtResponse.Text = vbNewLine + txtResponse.Text
        ' Unlike the checkbox start, this round resets the counter without clearing the box or
        ' resetting the per-student minimum and maximum.
        tmrResponseTest_Tick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Called when a student's property response arrives. This path has no check on the timer state
    ''' and no switch to the UI thread.
    ''' </summary>
    Public Sub PropertyResponseReceived(ByVal oStud As clsUser, ByVal iValue As Integer)
        Static m_iResponseRef As Integer
        Try
            Dim tResponseTime As Long = oStud.Systest_PropertyReceiveTime - oStud.Systest_PropertySendTime
            If oStud.Systest_PropertyResponseMAX < tResponseTime Then oStud.Systest_PropertyResponseMAX = tResponseTime
            ' Minimum and maximum are updated for every value, including values other than 0 and 1
            ' that produce no display line.
            If oStud.Systest_PropertyResponseMIN > tResponseTime Then oStud.Systest_PropertyResponseMIN = tResponseTime
            Dim sResponseTime As String = (New System.TimeSpan(tResponseTime)).ToString
            If sResponseTime.StartsWith("00:") Then sResponseTime = sResponseTime.Remove(0, 3)
            If sResponseTime.StartsWith("00:") Then sResponseTime = sResponseTime.Remove(0, 3)

            m_iResponseRef += 1
            If m_iResponseRef > 100 Then
                txtResponse.Text = ""
                m_iResponseRef = 0
            End If
            ' The value tells the two halves of a round apart: 1 is the tutor's set being echoed,
            ' and 0 is the student resetting it.
            If iValue = 1 Then
                txtResponse.Text = m_iResponseLoop.ToString + " - " + oStud.Name + "  " + sResponseTime + "  Property SET by Tutor" + vbNewLine + txtResponse.Text
            End If
            If iValue = 0 Then
                txtResponse.Text = m_iResponseLoop.ToString + " - " + oStud.Name + "  " + sResponseTime + "  Property RESET by student" + vbNewLine + txtResponse.Text
            End If

        Catch ex As Exception : LogException(ex)
        End Try
    End Sub

    Public Sub PlayerResponseReceived(ByVal oStud As clsUser, ByVal iValue As Integer)
        ' Player responses are counted only while the repeating timer runs. A manual round, or a
        ' test with interval 0, records no player times.
        If tmrResponseTest.Enabled = False Then Exit Sub
        Dim tResponseTime As Long = oStud.Systest_PlayerReceiveTime - oStud.Systest_PlayerSendTime
        If oStud.Systest_PlayerResponseMAX < tResponseTime Then oStud.Systest_PlayerResponseMAX = tResponseTime
        If oStud.Systest_PlayerResponseMIN > tResponseTime Then oStud.Systest_PlayerResponseMIN = tResponseTime
        Dim sResponseTime As String
        sResponseTime = (New System.TimeSpan(tResponseTime)).ToString
        If sResponseTime.StartsWith("00:") Then sResponseTime = sResponseTime.Remove(0, 3)
        If sResponseTime.StartsWith("00:") Then sResponseTime = sResponseTime.Remove(0, 3)
        ' 2 marks a stop and 3 marks a play. Other values update minimum and maximum only. This
        ' box is not cleared after 100 lines, unlike the property path.
        Select Case iValue
            Case 2
                txtResponse.Text = m_iResponseLoop.ToString + " - " + oStud.Name + "  " + sResponseTime + "  Player stop" + vbNewLine + txtResponse.Text
            Case 3
                txtResponse.Text = m_iResponseLoop.ToString + " - " + oStud.Name + "  " + sResponseTime + "  Player play" + vbNewLine + txtResponse.Text
        End Select
    End Sub

    Private Sub chkMonitorViewTestStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonitorViewTestStart.CheckedChanged
        Static m_sstartTime As String
        Static m_sDuration As String
        Static m_lStartTicks As Long
        If chkMonitorViewTestStart.Checked Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/MonitorView test started ####")
            APPLOG.WriteLine("Session:        " + TestSession.Label + "  ID: " + TestSession.ID.ToString)
            APPLOG.WriteLine("Students count: " + sStuds.Count.ToString)
            APPLOG.WriteLine(lnkSnapshotInterval.Text)
            APPLOG.WriteLine(chkMonitorViewDiscuss.Text + " = " + chkMonitorViewDiscuss.Checked.ToString)

            ' The test list is rebuilt from the session students at each start.
            ' MonitorViewTestLoop removes students from it when they are no longer accepted.
            MonitorViewTestStudents.Clear()
            m_bGroupAudio = False

            Dim oStud As clsUser
            For Each oStud In sStuds.Values
                Dim sID As String = oStud.ID.ToString
                sID = sID.PadRight(9)
                APPLOG.WriteLine("ID: " + sID + "  Name: " + oStud.Name + "  " + oStud.STMUser.ToString)
                ' Keyed by the ID as a string; the discuss tick later looks the current student up
                ' by this same key.
                MonitorViewTestStudents.Add(oStud.ID.ToString, oStud)
                If oStud.Group IsNot Nothing Then
                    ' Group mode is chosen as soon as one student has a group; it stays on for
                    ' this run and is cleared at the next start.
                    m_bGroupAudio = True
                End If
            Next
            Dim dStart As New DateTime(Now.Ticks)
            m_sstartTime = dStart.ToShortTimeString + "   " + dStart.ToShortDateString
            lblMonitorTestStarttime.Text = "Test started:  " + m_sstartTime

            m_lStartTicks = Now.Ticks

            chkMonitorViewTestStart.Text = "Stop"
            chkMonitorViewTestStart.BackColor = Color.Pink
            m_iMonitorViewTestLoop = 0
            ' The first student is monitored at once. The timer then moves on at each interval.
            MonitorViewTestLoop()
            Dim iMonitorViewInterval As Integer = CInt(Val(txtMonitorViewInterval.Text) * 1000)
            If iMonitorViewInterval > 0 Then
                tmrMonitorViewTest.Interval = iMonitorViewInterval
                tmrMonitorViewTest.Enabled = chkMonitorViewTestStart.Checked
                ' The discuss timer fires halfway through the monitoring interval. For "10"
                ' seconds, the test timer is 10000 ms and intercom starts 5000 ms after monitoring
                ' begins.
                tmrMonitorViewDiscuss.Interval = tmrMonitorViewTest.Interval / 2
            End If
        Else
            chkMonitorViewTestStart.Text = "Start"
            chkMonitorViewTestStart.BackColor = Color.Transparent
            ' Both timers are stopped, so a pending intercom for the last student does not fire
            ' after the test ends.
            tmrMonitorViewDiscuss.Enabled = False
            tmrMonitorViewTest.Enabled = False

            Dim oDuration As New TimeSpan(Now.Ticks - m_lStartTicks)
            m_sDuration = oDuration.Duration.Hours.ToString.PadLeft(2, "0"c) + ":" + oDuration.Duration.Minutes.ToString.PadLeft(2, "0"c) + ":" + oDuration.Duration.Seconds.ToString.PadLeft(2, "0"c)
            lblMonitorTestStarttime.Text = "Test time:  " + m_sDuration

            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test loops:   " & m_iMonitorViewTestLoop)
            APPLOG.WriteLine("Test started: " + m_sstartTime)
            APPLOG.WriteLine("Test time:    " + m_sDuration)
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("##### SystemTest/MonitorView test ended ####")
            APPLOG.WriteLine()
        End If

    End Sub

    ''' <summary>
    ''' Picks the next student in round-robin order. The Static index is kept between runs, so a new
    ''' run continues from the last position. With 3 students and an index of 2, i becomes 3 and
    ''' wraps to 0.
    ''' </summary>
    Private Sub MonitorViewTestLoop()
        Static m_iMonitorViewObjIdx As Integer
        Dim i As Integer = m_iMonitorViewObjIdx + 1
        If i < MonitorViewTestStudents.Count Then
            m_iMonitorViewObjIdx = i
        Else
            m_iMonitorViewObjIdx = 0
        End If
        m_oMonitorViewStud = DirectCast(MonitorViewTestStudents.GetByIndex(m_iMonitorViewObjIdx), clsUser)
        ' Accepted students are monitored. Others are removed from the list and no monitoring
        ' starts on this call.
        If m_oMonitorViewStud.Accepted Then
            m_iMonitorViewTestLoop += 1
            lblMonitorViewTestCounter.Text = "Current loop:  " + m_iMonitorViewTestLoop.ToString
            APPLOG.WriteLine()
            ' A student is shown as a group only when group mode was set at start and that student
            ' has a group.
            If m_bGroupAudio AndAlso m_oMonitorViewStud.Group IsNot Nothing Then
                lblMonitorViewTestStatus.Text = "Monitoring group: " + m_oMonitorViewStud.Group.ID.ToString
                APPLOG.WriteLine("- SystemTest - MonitorView test - Starting monitoring group: " + m_oMonitorViewStud.Group.ID.ToString + "  Test LOOP: " + m_iMonitorViewTestLoop.ToString)
            Else
                lblMonitorViewTestStatus.Text = "Monitoring student: " + m_oMonitorViewStud.Name
                APPLOG.WriteLine("- SystemTest - MonitorView test - Starting monitoring student: " + m_oMonitorViewStud.ID.ToString + "  " + m_oMonitorViewStud.Name + "  Test LOOP: " + m_iMonitorViewTestLoop.ToString)
            End If

            ' Setting this starts monitoring of the chosen student. tmrMonitorViewTest_Tick checks
            ' it to decide whether to close or advance.
            APPMODEL.MonitoredStudent = m_oMonitorViewStud
            ' With discussion on, the end of the loop is logged by the discuss timer after the
            ' intercom starts.
            If chkMonitorViewDiscuss.Checked Then
                tmrMonitorViewDiscuss.Enabled = True
            Else
                APPLOG.WriteLine("- SystemTest - MonitorView test - End of test LOOP: " + m_iMonitorViewTestLoop.ToString)
                APPLOG.WriteLine()
            End If
        Else
            MonitorViewTestStudents.RemoveAt(m_iMonitorViewObjIdx)
            If MonitorViewTestStudents.Count = 0 Then
                APPLOG.WriteLine("- SystemTest - MonitorView test ended <- NO STUDENTS TO MONITOR ")
                ' Unchecking raises CheckedChanged, which stops both timers and writes the test
                ' summary.
                chkMonitorViewTestStart.Checked = False
            End If
        End If

    End Sub

    Private Sub tmrMonitorViewTest_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMonitorViewTest.Tick
        ' Without the close option, ticks alternate: a tick with a monitored student clears it,
        ' and the next tick starts the next student, so each student takes two intervals.
        If chkMonitorClose.Checked = False Then
            If APPMODEL.MonitoredStudent Is Nothing Then
                MonitorViewTestLoop()
            Else
                APPMODEL.MonitoredStudent = Nothing
                Exit Sub
            End If
        Else
            '   not waiting snapshot close here
            MonitorViewTestLoop()
        End If
    End Sub

    ''' <summary>
    ''' Prompts until an acceptable value is given or the dialog returns empty text. Valid input is
    ''' 5 to 3600 seconds. Input longer than 4 characters or below 1 prompts again.
    ''' </summary>
    Private Sub lnkSnapshotInterval_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSnapshotInterval.LinkClicked
        Dim iMin As Integer = 5000
        Dim iMax As Integer = 3600000
        Dim sDefault As String = (APPMODEL.SnapShotInterval / 1000).ToString
        Do
            Try
                Dim sInput As String = InputBox(LOCAL.Text("PREFS_DLG_SS_RATE", "Give new Snapshot request interval value in seconds") + " (" + (iMin / 1000).ToString + "..." + (iMax / 1000).ToString + ").", BRAND.THISAPPLICATION_NAME, sDefault)
                ' InputBox returns an empty string on Cancel, which ends the loop without changing
                ' anything.
                If sInput.Length = 0 Then Exit Do
                If sInput.Length > 4 Then Continue Do
                If Val(sInput) < 1 Then Continue Do
                ' CInt rounds half to even, so "12.5" gives 12 and then 12000 ms. "2" gives 2000,
                ' which is below the minimum.
                Dim i As Integer = CInt(Val(sInput)) * 1000
                If i >= iMin And i <= iMax Then
                    APPMODEL.SnapShotInterval = i
                    APPSETTINGS.SnapShotInterval = i
                    lnkSnapshotInterval.Text = LOCAL.Text("PREFS_SNAPSHOT_INTERVAL", "Snapshot update interval / seconds =") + "  " + (APPMODEL.SnapShotInterval / 1000).ToString
                    APPLOG.WriteLine("SnapShotInterval changed     Value: " + i.ToString)
                Else
                    ' An out-of-range entry is shown again as the default in the next prompt.
                    sDefault = sInput
                    Continue Do
                End If
            Catch ex As Exception : LogException(ex)
            End Try
            ' Reached after a valid value is saved or after an exception is logged. Either way the
            ' dialog closes.
            Exit Do
        Loop
    End Sub

    Private Sub tmrMonitorViewDiscuss_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMonitorViewDiscuss.Tick
        ' Turned off at once so the timer acts as a one-shot; MonitorViewTestLoop re-enables it
        ' for each student.
        tmrMonitorViewDiscuss.Enabled = False
        ' The student may have been removed or may have left acceptance since monitoring began. In
        ' that case no intercom starts and no end-of-loop line is logged.
        If MonitorViewTestStudents.ContainsKey(m_oMonitorViewStud.ID.ToString) Then
            If m_oMonitorViewStud.Accepted Then
                ' Uses the same group-or-student choice as MonitorViewTestLoop, so the intercom
                ' target matches the one being monitored.
                If m_bGroupAudio AndAlso m_oMonitorViewStud.Group IsNot Nothing Then
                    lblMonitorViewTestStatus.Text = "Discussing with group: " + m_oMonitorViewStud.Group.ID.ToString
                    APPLOG.WriteLine("- SystemTest - MonitorView test - Starting intercom with group: " + m_oMonitorViewStud.Group.ID.ToString + "  Test LOOP: " + m_iMonitorViewTestLoop.ToString)
                    MySTM.IntercomGroup(m_oMonitorViewStud.Group.STMSession, True, True)
                Else
                    lblMonitorViewTestStatus.Text = "Discussing with student: " + m_oMonitorViewStud.Name
                    APPLOG.WriteLine("- SystemTest - MonitorView test - Starting discussing with student: " + m_oMonitorViewStud.ID.ToString + "  " + m_oMonitorViewStud.Name + "  Test LOOP: " + m_iMonitorViewTestLoop.ToString)
                    MySTM.Intercom(m_oMonitorViewStud, True)
                End If
                APPLOG.WriteLine("- SystemTest - MonitorView test - End of test LOOP: " + m_iMonitorViewTestLoop.ToString)
                APPLOG.WriteLine()
            End If
        End If
    End Sub

    Private Sub btnUserInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserInfo.Click
        APPLOG.WriteLine()
        APPLOG.WriteLine("##### SystemTest/Getting session student's info ####")
        For Each sStud As clsUser In sStuds.Values
            ' Writes each session student's details to the log, then opens the log file for
            ' viewing.
            clsAppController.LogUserInfo(sStud)
        Next
        APPLOG.WriteLine("##### SystemTest/Getting session student's info END ####")
        APPLOG.WriteLine()
        LinkLabel1_LinkClicked(Nothing, Nothing)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        APPLOG.WriteLine("##### SystemTest/Getting every student's info ####")
        ' Covers every user in the application model, not just the session students.
        For Each sStud As clsUser In APPMODEL.UsersList.Values
            clsAppController.LogUserInfo(sStud)
        Next
        APPLOG.WriteLine("##### SystemTest/Getting session student's info END ####")
        APPLOG.WriteLine()
        LinkLabel1_LinkClicked(Nothing, Nothing)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Opens the current log file in Notepad. A failure to start the process is logged and
            ' otherwise ignored.
            Dim myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start("notepad.exe", APPLOG.FileName)
        Catch ex As Exception : LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts or stops the mixer test. Its Static locals carry the start time between the start and
    ''' stop calls. The mute and microphone options are only written to the log.
    ''' </summary>
    Private Sub chkMixerTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMixerTest.CheckedChanged
        Static m_sstartTime As String
        Static m_sDuration As String
        Static m_lStartTicks As Long
        Dim sDays As String = ""
        If chkMixerTest.Checked Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/Mixer test started ####")
            APPLOG.WriteLine("Session:               " + TestSession.Label + "  ID: " + TestSession.ID.ToString)

            APPLOG.WriteLine(chkPlaybackVolume.Text + " = " + chkPlaybackVolume.Checked.ToString)
            APPLOG.WriteLine(chkPlaybackMute.Text + " = " + chkPlaybackMute.Checked.ToString)
            APPLOG.WriteLine(chkRecordingMicVolume.Text + " = " + chkRecordingMicVolume.Checked.ToString)
            APPLOG.WriteLine("Interval               " + txtMixerTestInterval.Text + "ms")
            APPLOG.WriteLine()

            chkMixerTest.Text = "Stop"
            chkMixerTest.BackColor = Color.Pink

            Dim dNow As DateTime
            dNow = Now
            Dim dStart As New DateTime(dNow.Ticks)
            m_sstartTime = dStart.ToShortTimeString + "   " + dStart.ToShortDateString
            lblMixerTestStartTime.Text = "Test started:  " + m_sstartTime

            m_lStartTicks = Now.Ticks
            MixerTestLoop()
            ' This interval is read as milliseconds with no scaling, unlike the other tests: "500"
            ' gives 500 ms.
            Dim iMixerInterval As Integer = CInt(Val(txtMixerTestInterval.Text))
            If iMixerInterval > 0 Then
                tmrMixerTest.Interval = iMixerInterval
                tmrMixerTest.Enabled = True
            End If
        Else
            chkMixerTest.Text = "Start"
            chkMixerTest.BackColor = Color.Transparent
            tmrMixerTest.Enabled = False

            Dim oDuration As New TimeSpan(Now.Ticks - m_lStartTicks)
            ' sDays is a fresh local on each call, so the days prefix appears only when this run
            ' lasted a full day or longer.
            If oDuration.Duration.Days > 0 Then sDays = oDuration.Duration.Days.ToString + " Days  "
            m_sDuration = sDays + oDuration.Duration.Hours.ToString.PadLeft(2, "0"c) + ":" + oDuration.Duration.Minutes.ToString.PadLeft(2, "0"c) + ":" + oDuration.Duration.Seconds.ToString.PadLeft(2, "0"c)
            lblMixerTestStartTime.Text = "Test time:  " + m_sDuration

            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test started: " + m_sstartTime)
            APPLOG.WriteLine("Test time:    " + m_sDuration)
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("##### SystemTest/Mixer test ended ####")
            APPLOG.WriteLine()
        End If

    End Sub

    ''' <summary>
    ''' The log markers around each round show in the log whether a round finished.
    ''' </summary>
    Private Sub tmrMixerTest_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMixerTest.Tick
        APPLOG.WriteLine("MixerTestLoop start 0 ------------------------")
        MixerTestLoop()
        APPLOG.WriteLine("MixerTestLoop end ------------------------")
    End Sub

    ''' <summary>
    ''' Sweeps the playback volume. The Static value is applied first and then raised by the step,
    ''' and it is kept between test runs. With step 30, the values set are 0, 30, 60, 90, then 120
    ''' wraps to 0.
    ''' </summary>
    Private Sub MixerTestLoop()
        Static m_iMixerVolume As Integer
        APPLOG.WriteLine("MixerTestLoop start 1 ------------------------")
        ' The wrap test comes before the value is applied, so any value up to 100 is still used.
        ' With step 25, the values set are 0, 25, 50, 75 and 100.
        If m_iMixerVolume > 100 Then m_iMixerVolume = 0
        APPLOG.WriteLine("MixerTestLoop start 2 ------------------------")
        If chkPlaybackVolume.Checked Then MySTM.MixerPlaybackVolume = m_iMixerVolume
        APPLOG.WriteLine("MixerTestLoop start 3 ------------------------")
        APPLOG.WriteLine("MixerTestLoop start 4 ------------------------")
        ' Val gives 0 for empty or non-numeric step text, and the volume then stays at the same
        ' value every round.
        m_iMixerVolume = m_iMixerVolume + CInt(Val(txtMixerTestStep.Text))
        APPLOG.WriteLine("MixerTestLoop start 5 ------------------------")
    End Sub


End Class
