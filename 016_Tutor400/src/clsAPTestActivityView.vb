' Runs the teacher's side of a recorded AP exam as a step-by-step state machine: test student
' audio, collect student ID numbers, record and play back those IDs, then start, pause and end the
' exam recording. Each button handler checks the clicked button's state, runs session or player
' calls, and moves to a new TestState through ChangeTestState, which enables and relabels the
' controls for that step and stores m_CurrentState. The ID helpers read and write TestID on each
' accepted user from oMySession.Controller. IsIDsReady fills DuplicateStudIDCollection, and
' SendIDRequestToUsers and ShowIDsNotReadyMessage read it. Initialize must run first because it
' sets oMySession, which the handlers use.
Imports GUICommon

Public Class clsAPTestActivityView
    Inherits clsActivityView


#Region "Declarations"

    ''' <summary>
    ''' Steps of the exam flow. ChangeTestState applies the control setup for each value, and
    ''' StudentIDChanged ignores ID updates while the state is ExamStarted or ExamPaused.
    ''' </summary>
    Private Enum TestState As Integer
        Idle = 0
        TestingAudioStarted
        TestingAudioDone
        AskingID
        AskingIDDone
        RecordingID
        RecordingIDDone
        ExamStarted
        ExamPaused
        PlayingID
        PlayIDDone
    End Enum

    ''' <summary>
    ''' When True, entering AskingID resets every student's TestID to the waiting text and sends the
    ''' request to everyone. When False, only students who are waiting, have an empty ID or are in
    ''' DuplicateStudIDCollection are asked. ReRequestIDMessage, the close dialog result and the
    ''' btnStudID handler set this flag.
    ''' </summary>
    Private m_bAskFromAll As Boolean = True

    Dim lblStudID As Label = New Label
    Dim lblExam As Label = New Label

    Private WithEvents btnStudID As New CmdButton.CmdButton
    Private WithEvents btnPauseRecord As New CmdButton.CmdButton
    Private WithEvents btnRecordID As New CmdButton.CmdButton
    Private WithEvents btnPlayId As New CmdButton.CmdButton
    Private WithEvents btnTestAudio As New CmdButton.CmdButton

    Private oMySession As clsSession
    ''' <summary>
    ''' Localized placeholder written into TestID while a student's answer is pending. IsIDsReady
    ''' and IsIDsCleared compare against it, and it is reloaded in CultureChanged.
    ''' </summary>
    Private m_sEnteringText As String = ""
    ''' <summary>
    ''' Non-generic list keyed by user ID string, holding every student whose TestID collides with
    ''' another's. IsIDsReady clears it on each call, and it is refilled only when duplicates are
    ''' found.
    ''' </summary>
    Private DuplicateStudIDCollection As New SortedList
    ''' <summary>
    ''' Minimum TestID length that IsIDsReady accepts. It is also the digit count pushed to students
    ''' and shown in the request message.
    ''' </summary>
    Private Const STUD_ID_DIGITCOUNT As Integer = 8
    Private Const STUD_ID_EXTRACHARS As Integer = 1

    ''' <summary>
    ''' Written at the end of every ChangeTestState call. The start-button and play-ID handlers and
    ''' StudentIDChanged branch on it.
    ''' </summary>
    Private m_CurrentState As TestState = TestState.Idle

#End Region

#Region "Activity control events"

    ''' <summary>
    ''' Builds the layout top-down: the ID label at y=285, then the audio test, ID request, record
    ''' and play buttons stacked below it. The pause button sits at the panel bottom with Start/End
    ''' and the exam label above it. Then it clears the voice-insert lock, enters Idle and loads the
    ''' texts.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()
        Dim oLabel As Label

        'Label of Acitivy - Student Identity   
        picActBG.Controls.Add(lblStudID)
        oLabel = lblStudID
        oLabel.Parent = picActBG
        oLabel.Width = oLabel.Parent.Width
        oLabel.Location = New Point(21, 285)
        oLabel.BackColor = Color.Transparent
        oLabel.TextAlign = ContentAlignment.MiddleLeft

        Dim nExtendedPoint = New Point(0, 0)
        Dim pButton As CmdButton.CmdButton

        'Button of test audio
        picActBG.Controls.Add(btnTestAudio)
        pButton = btnTestAudio
        pButton.Parent = picActBG
        pButton.ButtonImageList = BRAND.ilstButton150_20
        pButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggledClicks
        pButton.ButtonIconList = BRAND.ilstButtonIcons
        pButton.ButtonIconIndex = 78
        nExtendedPoint = btnStudID.ButtonIconLocation
        ' The icon X comes from btnStudID's current icon location and Y is fixed at 2. The other
        ' three icon buttons repeat this.
        pButton.ButtonIconLocation = New System.Drawing.Point(nExtendedPoint.X, 2)
        ' Placed directly under the ID label.
        pButton.Location = New Point(21, lblStudID.Top + lblStudID.Height)
        pButton.Enabled = APPMODEL.Connected


        'Button of request ID
        picActBG.Controls.Add(btnStudID)
        pButton = btnStudID
        pButton.Parent = picActBG
        pButton.ButtonImageList = BRAND.ilstButton150_20
        pButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggledClicks
        pButton.ButtonIconList = BRAND.ilstButtonIcons
        pButton.ButtonIconIndex = 78
        nExtendedPoint = btnStudID.ButtonIconLocation
        pButton.ButtonIconLocation = New System.Drawing.Point(nExtendedPoint.X, 2)
        ' Offset from the audio button's top by the label's height, not by the button's own
        ' height.
        pButton.Location = New Point(21, btnTestAudio.Top + lblStudID.Height)
        pButton.Enabled = False


        'Button of record ID
        picActBG.Controls.Add(btnRecordID)
        pButton = btnRecordID
        pButton.Parent = picActBG
        pButton.ButtonImageList = BRAND.ilstButton150_20
        pButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggledClicks
        pButton.ButtonIconList = BRAND.ilstButtonIcons
        pButton.ButtonIconIndex = 79
        nExtendedPoint = btnStudID.ButtonIconLocation
        pButton.ButtonIconLocation = New System.Drawing.Point(nExtendedPoint.X, 2)
        ' Each of the record and play buttons sits 5 px below the previous one. For example, if
        ' btnStudID is at Top 320 with Height 20, this button lands at 345.
        pButton.Location = New Point(btnStudID.Left, btnStudID.Top + btnStudID.Height + 5)
        pButton.Enabled = False

        'Button of play ID
        picActBG.Controls.Add(btnPlayId)
        pButton = btnPlayId
        pButton.Parent = picActBG
        pButton.ButtonImageList = BRAND.ilstButton150_20
        pButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggledClicks
        pButton.ButtonIconList = BRAND.ilstButtonIcons
        pButton.ButtonIconIndex = 79
        nExtendedPoint = btnStudID.ButtonIconLocation
        pButton.ButtonIconLocation = New System.Drawing.Point(nExtendedPoint.X, 2)
        pButton.Location = New Point(btnStudID.Left, btnRecordID.Top + btnRecordID.Height + 5)
        pButton.Enabled = False

        'Button of pause recording
        picActBG.Controls.Add(btnPauseRecord)
        pButton = btnPauseRecord
        pButton.Parent = picActBG
        pButton.ButtonImageList = BRAND.ilstButton150_20
        pButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggledClicks
        ' Anchored to the bottom: with a panel height of 500 and a button height of 20, Top = 500
        ' - 20 - 20 = 460.
        pButton.Location = New Point(21, picActBG.Height - pButton.Height - 20)
        pButton.Enabled = False
        ' Starts Active, so CultureChanged gives it the resume text until ExamStarted sets it
        ' NonActive.
        pButton.ButtonState = CmdButton.CmdButton.ButtonStateType.Active

        'move start btn & end btn to new location
        Dim oButton As CmdButton.CmdButton
        oButton = btnStartActivity
        picActBG.Controls.Add(btnStartActivity)
        oButton.Parent = picActBG
        oButton.ButtonImageList = BRAND.ilstButton75_20
        oButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.SingleClick
        ' Start sits 5 px above the pause button. End is then placed at Start.Left + Width - 1, so
        ' the two buttons share a 1 px edge.
        oButton.Location = New Point(btnPauseRecord.Left, btnPauseRecord.Top - oButton.Height - 5)
        oButton.Enabled = APPMODEL.Connected

        oButton = btnEndActivity
        picActBG.Controls.Add(btnEndActivity)
        oButton.Parent = picActBG
        oButton.ButtonImageList = BRAND.ilstButton75_20
        oButton.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.SingleClick
        oButton.Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
        oButton.Enabled = APPMODEL.Connected

        'Label of Acitivy - Execute the test
        With lblExam
            .Visible = True
            .Enabled = False
            picActBG.Controls.Add(lblExam)
            .Parent = picActBG
            .Width = .Parent.Width

            ' The exam label sits directly above the Start button.
            .Location = New Point(btnStartActivity.Left, btnStartActivity.Top - .Height)
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        ' Cached session used by every handler and ID helper. Dispose clears its STM properties
        ' and then sets it to Nothing.
        oMySession = Session

        ' The lock is turned off after the teacher is told why, and the dialog offers only OK.
        If APPMODEL.ClassroomControls.View.IsVoiceInsertLocked = True Then
            MessageBox.Show(LOCAL.Text("VOICE_INSERT_LOCK_AP_EXAM_UNCHECK", "Voice Insert is Locked On for Students. The lock will be removed for AP Exam test to perform accurately."), _
                            BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation, _
                            MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            APPMODEL.ClassroomControls.View.IsVoiceInsertLocked = False
        End If

        ' Idle is applied before the texts load. CultureChanged then calls
        ' ChangeTestState(m_CurrentState) again, which re-applies Idle with localized captions.
        ChangeTestState(TestState.Idle)
        CultureChanged() 'Language load
    End Sub

    ''' <summary>
    ''' Releases this view's controls and session properties first, then the base class's resources,
    ''' then skips finalization.
    ''' </summary>
    Overloads Overrides Sub Dispose()
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub

    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Clears every accepted student's TestID so IDs do not carry into the next activity.
            ' UpdateStudentTestIDs does nothing if the session is already gone.
            UpdateStudentTestIDs("")
            btnEndActivity.Dispose()
            btnStartActivity.Dispose()

            btnRecordID.Dispose()
            btnStudID.Dispose()
            btnPauseRecord.Dispose()
            btnPlayId.Dispose()
            lblExam.Dispose()
            lblStudID.Dispose()
            If Not oMySession Is Nothing Then
                ' Removes the exam subtree and the player lock that SendIDRequestToUsers and
                ' ChangeTestState set on the session.
                oMySession.RemoveSTMProperty("Activities/APExam", False)
                oMySession.RemoveSTMProperty("player_locked", False)
                oMySession = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reloads all captions, including the waiting placeholder. The pause button's text is chosen
    ''' from its current state, and the current step is re-applied at the end so step-dependent
    ''' captions also switch language.
    ''' </summary>
    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()
        m_sEnteringText = LOCAL.Text("ACT_AP_WAITINGID", "Waiting for ID...")
        lblStudID.Text = LOCAL.Text("ACT_AP_STUD_IDENTITY", "Student identification")
        lblExam.Text = LOCAL.Text("ACT_AP_EXECUTE", "Excecute the test")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        btnPauseRecord.ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_PAUSE", "Pauses/continues student recorders")
        If btnPauseRecord.ButtonState = CmdButton.CmdButton.ButtonStateType.Active Then
            btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_CONT", "Resume recording")
        Else
            btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
        End If

        btnPlayId.ButtonText = LOCAL.Text("ACT_AP_BTN_PLAYID", "Play student ID's")
        btnTestAudio.ButtonText = LOCAL.Text("ACT_AP_BTN_TESTAUDIO", "Test student's audio")

        ChangeTestState(m_CurrentState)
    End Sub

    ''' <summary>
    ''' Each case sets only the controls that change on that step and leaves the rest as the
    ''' previous step left them, so the on-screen result depends on the order of transitions. Idle
    ''' is the case that resets every button. Enabling is gated on the connection state read once at
    ''' entry. The state is stored after the Select, including for values with no case.
    ''' </summary>
    Private Sub ChangeTestState(iState As TestState)
        Dim bIsConnected As Boolean = APPMODEL.Connected
        Select Case iState
            Case TestState.Idle
                ' Idle and ExamStarted both write the same player_locked value from
                ' GetPlayerLockRegularActivity.
                If Not oMySession Is Nothing Then
                    oMySession.SetSTMProperty("player_locked", GetPlayerLockRegularActivity(), True, False)
                End If
                With btnStudID
                    .Enabled = False
                    If .Enabled Then
                        .ButtonIconIndex = 78
                    Else
                        .ButtonIconIndex = 79
                    End If
                    .ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                    .ButtonText = LOCAL.Text("ACT_AP_BTN_IDREQ", "Send ID requests")
                    .ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_IDENTER", "Opens dialog to students to enter the student ID numbers")
                End With
                With btnRecordID
                    .Enabled = False
                    .ButtonText = LOCAL.Text("ACT_AP_BTN_RECID_START", "Start recording ID")
                    .ButtonIconIndex = 79
                End With
                ' In Idle only the audio test can be used, and only while connected; it is the
                ' entry point of the flow.
                btnTestAudio.Enabled = bIsConnected
                btnTestAudio.ButtonIconIndex = 78
                btnPlayId.Enabled = False
                btnPlayId.ButtonIconIndex = 79
                btnPauseRecord.Enabled = False
                btnEndActivity.Enabled = False
                btnStartActivity.Enabled = False
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                lblExam.Enabled = False

            Case TestState.TestingAudioStarted  '(btnTestAudio active)
                btnTestAudio.ButtonText = LOCAL.Text("ACT_AP_BTN_TESTAUDIO_END", "End Test audio")
                btnStudID.Enabled = False
                btnStudID.ButtonIconIndex = 79

            Case TestState.TestingAudioDone '(btnTestAudio idle)
                btnTestAudio.ButtonText = LOCAL.Text("ACT_AP_BTN_TESTAUDIO", "Test audio")
                ' Finishing the audio test is what makes ID requesting available.
                btnStudID.Enabled = True
                btnTestAudio.ButtonIconIndex = 37
                btnStudID.ButtonIconIndex = 78

            Case TestState.AskingID   '(btnStudID active)
                ' The waiting text is written to everyone before sending, so a full request starts
                ' from a clean slate. A partial request leaves valid IDs untouched.
                If m_bAskFromAll Then
                    UpdateStudentTestIDs(m_sEnteringText)
                End If
                SendIDRequestToUsers(m_bAskFromAll)

                With btnStudID
                    ' Kept enabled while requesting so the teacher can click it again to end the
                    ' request.
                    .Enabled = bIsConnected
                    .ButtonState = CmdButton.CmdButton.ButtonStateType.Active
                    .ButtonText = LOCAL.Text("ACT_AP_BTN_IDREQ_END", "End ID requesting")
                    .ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_CLOSEID", "Closes ID dialogs from students")
                End With
                btnTestAudio.Enabled = False
                btnTestAudio.ButtonIconIndex = 77

                btnRecordID.Enabled = False
                btnRecordID.ButtonIconIndex = 79

                btnStartActivity.Enabled = False
                lblExam.Enabled = False

            ' Ending a request opens ID recording when connected, and its icon follows the
            ' resulting Enabled value.
            Case TestState.AskingIDDone '(btnStudID idle )
                btnStudID.Enabled = bIsConnected
                If btnStudID.Enabled Then
                    btnStudID.ButtonIconIndex = 37
                Else
                    btnStudID.ButtonIconIndex = 77
                End If

                btnStudID.ButtonText = LOCAL.Text("ACT_AP_BTN_IDREQ", "Send ID requests")
                btnStudID.ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_IDENTER", _
                                         "Opens dialog to students to enter the student ID numbers")

                With btnRecordID
                    .Enabled = bIsConnected
                    If .Enabled Then
                        .ButtonIconIndex = 78
                    Else
                        .ButtonIconIndex = 79
                    End If
                    .ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_REC", _
                                    "Starts/ends recording of student recorders. Students responses are recorded to a test file")
                    .ButtonText = LOCAL.Text("ACT_AP_BTN_RECID_START", "Start recording ID")
                End With

            ' While IDs are being recorded, starting the exam and new ID requests are blocked.
            Case TestState.RecordingID  '(btnRecordId active)
                btnRecordID.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_END", "End recording")
                btnRecordID.ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_REC_END", _
                                            "Ends recording of student responses")
                btnRecordID.ButtonState = CmdButton.CmdButton.ButtonStateType.Active
                btnStartActivity.Enabled = False
                btnStudID.Enabled = False


            ' After recording, the exam can start when connected, and playback of the recorded IDs
            ' is enabled even without a connection.
            Case TestState.RecordingIDDone  '(btnRecordId active)
                btnRecordID.ButtonIconIndex = 37
                btnRecordID.ButtonText = LOCAL.Text("ACT_AP_BTN_RECID_START", "Start recording ID")
                btnRecordID.ButtonToolTip = LOCAL.Text("ACT_AP_TTIP_IDREC_START", _
                                            "Start recording with student recorders")

                lblExam.Enabled = bIsConnected
                btnStartActivity.Enabled = bIsConnected
                btnPlayId.Enabled = True
                btnPlayId.ButtonIconIndex = 78

            ' Locks out all ID buttons for the exam. It also resets the pause button to NonActive
            ' with the pause text, so its next click stops student recording.
            Case TestState.ExamStarted  '( btnStartActivity active )
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = bIsConnected
                btnPauseRecord.Enabled = bIsConnected
                btnRecordID.Enabled = False
                btnPlayId.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                btnPlayId.Enabled = False
                btnPlayId.ButtonIconIndex = 77

                btnRecordID.ButtonIconIndex = 77
                btnStudID.Enabled = False
                btnStudID.ButtonIconIndex = 77
                If Not oMySession Is Nothing Then
                    oMySession.SetSTMProperty("player_locked", GetPlayerLockRegularActivity(), True, False)
                End If
                btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
                btnPauseRecord.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
            ' The pause-record button is enabled here regardless of the connection state.
            Case TestState.ExamPaused
                btnStartActivity.Enabled = bIsConnected
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = bIsConnected
                btnPauseRecord.Enabled = True
                btnPauseRecord.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
        End Select
        m_CurrentState = iState
    End Sub

    'Check for exist students have the same ID or empty ID, if have, we cannot begin export test
    Private Function IsIDsReady() As Boolean
        ' True only if every accepted user's TestID is at least STUD_ID_DIGITCOUNT characters,
        ' differs from the waiting text and is unique, and also when there are no users. A short
        ' or waiting ID returns False at once, leaving DuplicateStudIDCollection empty. Example:
        ' IDs "12345678", "12345678", "87654321" put "12345678" into DuplicateID, both holders go
        ' into the collection, and the result is False.
        Dim SortedUsers As New SortedList(Of String, clsUser)
        Dim oUser As clsUser
        Dim SortedID As New SortedList(Of String, clsUser)
        Dim DuplicateID As New SortedList(Of String, clsUser)

        'sort ID to inspect student ID duplicate
        SortedUsers = oMySession.Controller.GetAcceptedUsers
        DuplicateStudIDCollection.Clear()

        For Each oUser In SortedUsers.Values
            If oUser.TestID.Length >= STUD_ID_DIGITCOUNT Then
                ' pick ID with 8 digits or 8 + predefined extra characters 

                If oUser.TestID.Equals(m_sEnteringText) Then
                    Return False
                End If

                If SortedID.ContainsKey(oUser.TestID) Then
                    ' add to duplicate collection
                    If DuplicateID.ContainsKey(oUser.TestID) = False Then
                        DuplicateID.Add(oUser.TestID, oUser)
                    End If
                Else
                    ' add oUser to sortedID collection
                    SortedID.Add(oUser.TestID, oUser)
                End If

            Else
                ' id not properly entered -> exit
                Return False
            End If
        Next

        ' all ID's looked fine here:
        If DuplicateID.Count.Equals(0) Then
            'all ids ok and unique
            Return True
        Else
            UpdateDuplicateStudentsCollection(DuplicateID)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Compares every accepted user's TestID with each duplicated key and adds matches by user ID.
    ''' This includes the first holder, which IsIDsReady kept in SortedID rather than DuplicateID.
    ''' The ContainsKey guard keeps a user from being added twice.
    ''' </summary>
    Private Sub UpdateDuplicateStudentsCollection(ByVal DuplicateIDCollection As SortedList(Of String, clsUser))
        Dim SortedUsers As New SortedList(Of String, clsUser)
        SortedUsers = oMySession.Controller.GetAcceptedUsers
        Dim oUser As clsUser
        Dim i As Integer

        'update
        For Each oUser In SortedUsers.Values
            For i = 0 To DuplicateIDCollection.Count - 1
                If oUser.TestID.Equals(DuplicateIDCollection.Keys(i)) Then
                    If DuplicateStudIDCollection.ContainsKey(oUser.ID.ToString) = False Then
                        DuplicateStudIDCollection.Add(oUser.ID.ToString, oUser)
                    End If
                End If
            Next
        Next

    End Sub

    'Update current collection for student telling it
    Private Sub UpdateStudentTestIDs(ByVal sText As String)
        ' Writes the same text to every accepted user: "" clears the IDs, and the waiting text
        ' marks everyone as pending. Nothing is treated as "", and without a session nothing
        ' happens.
        Dim SortedUsers As New SortedList(Of String, clsUser)
        If sText Is Nothing Then sText = ""

        If Not oMySession Is Nothing Then
            SortedUsers = oMySession.Controller.GetAcceptedUsers
            For Each oUser As clsUser In SortedUsers.Values
                oUser.TestID = sText
            Next
        End If

    End Sub

    ''' <summary>
    ''' True when every TestID is empty or still the waiting text, meaning no student has entered
    ''' anything. It is also True when there are no users.
    ''' </summary>
    Private Function IsIDsCleared() As Boolean
        Dim SortedUsers As New SortedList(Of String, clsUser)

        SortedUsers = oMySession.Controller.GetAcceptedUsers
        For Each oUser As clsUser In SortedUsers.Values
            If oUser.TestID.Length > 0 AndAlso oUser.TestID.Equals(m_sEnteringText) = False Then
                Return False
            End If
        Next
        Return True
    End Function

    'Send ID question dialog to student pcs
    Private Sub SendIDRequestToUsers(ByVal bSendToAll As Boolean)
        Dim sMessage As String = LOCAL.Text("ACT_AP_REQUEST_TEXT_TO_STUDENTS_1", "Give your personal ID number")
        ' Builds, for example, "Give your personal ID number  (8 digits)", with two spaces before
        ' the parenthesis.
        sMessage &= "  (" & STUD_ID_DIGITCOUNT.ToString & " " & LOCAL.Text("ACT_AP_REQUEST_TEXT_TO_STUDENTS_2", "digits") & ")"
        Dim SortedUsers As SortedList(Of String, clsUser)
        Dim oUser As clsUser

        SortedUsers = oMySession.Controller.GetAcceptedUsers
        For Each oUser In SortedUsers.Values
            ' The non-short-circuit Or evaluates all four tests. With bSendToAll False, only users
            ' who are waiting, empty or listed as duplicates are asked again.
            If bSendToAll Or oUser.TestID.Equals(m_sEnteringText) Or oUser.TestID.Length = 0 _
                   Or DuplicateStudIDCollection.ContainsKey(oUser.ID.ToString) Then

                ' The old request subtree is removed before the new digit count and message are
                ' set, so each request is pushed fresh. The user is then marked as waiting.
                oUser.RemoveSTMProperty("Activities/APExam", True)
                oUser.SetSTMProperty("Activities/APExam/DigitCount", STUD_ID_DIGITCOUNT, True, False)
                oUser.SetSTMProperty("Activities/APExam/Message", sMessage, True, False)
                oUser.TestID = m_sEnteringText

            End If
        Next
    End Sub

    ''' <summary>
    ''' The dialog receives IsIDsReady's result, which also refreshes the duplicate list that
    ''' DuplicateIDsFound reads. Returns False on Cancel. The dialog's AskFromAll choice is stored
    ''' even when it is cancelled.
    ''' </summary>
    Private Function ShowIDsNotReadyMessage() As Boolean
        Dim bRet As Boolean = True
        Dim oDlg As New frmStudIDCloseDialog

        oDlg.AskFromAll = IsIDsReady()
        oDlg.DuplicateIDsFound = Not DuplicateStudIDCollection.Count.Equals(0)
        oDlg.ShowDialog()
        If oDlg.DialogResult = DialogResult.Cancel Then
            bRet = False
        End If
        'save Flag
        m_bAskFromAll = oDlg.AskFromAll
        oDlg.Dispose()
        oDlg = Nothing
        Return bRet
    End Function

    ''' <summary>
    ''' OK forces a full re-request and returns True. Cancel returns False and leaves m_bAskFromAll
    ''' unchanged.
    ''' </summary>
    Private Function ReRequestIDMessage() As Boolean
        Dim sMsg As String = LOCAL.Text("ACT_AP_DLG_ALL_READY", _
        "All students have already entered their ID's. Would you like to clear existing ID's and make a new query?")
        If MessageBox.Show(sMsg, _
                        BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, _
                        MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Cancel Then
            Return False
        Else
            m_bAskFromAll = True
        End If
        Return True
    End Function

#End Region

#Region "Workstation events"

    ''' <summary>
    ''' Any connection change, up or down, clears all IDs and returns to Idle. Idle then enables the
    ''' audio test only if connected.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        UpdateStudentTestIDs("")
        ChangeTestState(TestState.Idle)
    End Sub

    ''' <summary>
    ''' Once every ID is valid and unique, the request finishes by itself: the button is forced
    ''' NonActive and AskingIDDone is applied. During the exam, ID changes are ignored.
    ''' </summary>
    Friend Overrides Sub StudentIDChanged()
        If m_CurrentState <> TestState.ExamStarted AndAlso m_CurrentState <> TestState.ExamPaused _
                AndAlso IsIDsReady() Then
            btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
            ChangeTestState(TestState.AskingIDDone)
        End If
    End Sub

    'to request id workstation, dialog require students input their stud ID 
    Private Sub btnStudID_ButtonMouseClick(ByVal sender As Object) Handles btnStudID.ButtonMouseClick
        ' Active is handled as starting a request and NonActive as ending one. When starting: with
        ' no students the button reverts; if no IDs have been entered, everyone is asked; if all
        ' IDs are valid, the teacher confirms a full re-query; otherwise the not-ready dialog
        ' decides, and Cancel reverts the button.
        If btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.Active Then
            If Not IsStudentsInSession() Then
                btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                Exit Sub
            Else
                If IsIDsCleared() Then
                    m_bAskFromAll = True

                Else
                    If IsIDsReady() Then
                        If ReRequestIDMessage() Then
                            ChangeTestState(TestState.AskingID)
                        Else
                            btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                            ChangeTestState(TestState.AskingIDDone)
                        End If
                        Exit Sub
                    Else
                        If Not ShowIDsNotReadyMessage() Then
                            btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                            Exit Sub
                        End If
                    End If
                End If
            End If
            'onscreen ask student ID
            If IsIDsReady() Then
                If m_bAskFromAll Then
                    ChangeTestState(TestState.AskingID)
                Else
                    ChangeTestState(TestState.AskingIDDone)
                    btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                End If
            Else
                ChangeTestState(TestState.AskingID)
            End If

        Else
            ' When ending with incomplete IDs, accepting the dialog sends the request again.
            ' Cancelling keeps the button Active so requesting continues.
            If Not IsIDsReady() Then
                If ShowIDsNotReadyMessage() Then
                    ChangeTestState(TestState.AskingID)
                Else
                    btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.Active
                End If
            Else
                ChangeTestState(TestState.AskingIDDone)
            End If
        End If
    End Sub

    Private Sub btnTestAudio_ButtonMouseClick(sender As Object) Handles btnTestAudio.ButtonMouseClick
        ' The audio test plays the session while the button is Active and stops it when toggled
        ' back.
        If btnTestAudio.ButtonState = CmdButton.CmdButton.ButtonStateType.Active Then
            oMySession.State = SessionStates.Play
            ChangeTestState(TestState.TestingAudioStarted)
        Else
            oMySession.State = SessionStates.Stop
            ChangeTestState(TestState.TestingAudioDone)
        End If
    End Sub


    Private Sub btnPauseRecord_ButtonMouseClick(ByVal sender As Object) Handles btnPauseRecord.ButtonMouseClick
        ' Active means paused: student own-voice recording is stopped. NonActive resumes it. The
        ' text mirrors the rule used in CultureChanged.
        If btnPauseRecord.ButtonState = CmdButton.CmdButton.ButtonStateType.Active Then
            btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_CONT", "Resume recording")
            MySTM.PlayerRecOwnVoiceStop(oMySession, True)
        Else
            btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
            MySTM.PlayerRecOwnVoice(oMySession)
        End If
    End Sub


    Private Sub btnRecordID_ButtonMouseClick(sender As Object) Handles btnRecordID.ButtonMouseClick
        ' Recording is refused until IDs are ready. If the dialog is accepted, the flow goes back
        ' to asking. Otherwise the player is closed before own-voice recording starts.
        If btnRecordID.ButtonState = CmdButton.CmdButton.ButtonStateType.Active Then
            If Not IsIDsReady() Then
                btnRecordID.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                If ShowIDsNotReadyMessage() Then
                    ChangeTestState(TestState.AskingID)
                End If
            Else
                ChangeTestState(TestState.RecordingID)
                MySTM.PlayerClose(oMySession)
                MySTM.PlayerRecOwnVoice(oMySession)
            End If
        Else
            ' The step changes before recording stops, so buttons are re-enabled first.
            ChangeTestState(TestState.RecordingIDDone)
            MySTM.PlayerRecOwnVoiceStop(oMySession, True)

        End If
    End Sub


    Private Sub btnPlayId_ButtonMouseClick(sender As Object) Handles btnPlayId.ButtonMouseClick
        If btnPlayId.ButtonState = CmdButton.CmdButton.ButtonStateType.Active Then
            ' Playback works only right after ID recording; in any other state the button simply
            ' reverts.
            If m_CurrentState <> TestState.RecordingIDDone Then
                btnPlayId.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                Exit Sub
            End If

            Dim sortedUsers As SortedList(Of String, clsUser)

            sortedUsers = oMySession.Controller.GetAcceptedUsers()
            For Each oUser As clsUser In sortedUsers.Values
                ' Each student view starts watching for playback before the player rewinds to 0
                ' and starts, so DidStudentPlay can be checked when playback ends.
                oUser.View.StartStudentPlayDetection()
            Next
            MySTM.PlayerSeek(oMySession, 0)
            MySTM.PlayerStart(oMySession)

        Else
            Dim listNotPlayStud As New ArrayList
            Dim sortedUsers As SortedList(Of String, clsUser)

            sortedUsers = oMySession.Controller.GetAcceptedUsers
            For Each oUser As clsUser In sortedUsers.Values
                ' Students whose view saw no playback are listed by name. The icon changes only
                ' when every student played.
                If oUser.View.DidStudentPlay() = False Then
                    listNotPlayStud.Add(oUser.Name)
                End If
            Next

            If listNotPlayStud.Count > 0 Then
                ' Names are joined with a comma and no space, and go in at the text's {0}.
                MessageBox.Show(String.Format(LOCAL.Text("APTEST_STUDENTPLAYERS_NOTPLAYING", "Following Student players indicate that they " & _
                        "did not play the ID correctly: {0}. Check the workstations."), String.Join(",", CType(listNotPlayStud.ToArray( _
                        Type.GetType("System.String")), String()))), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
            Else
                btnPlayId.ButtonIconIndex = 37
            End If

            ' The player is stopped and sought to -1 whether or not any student failed.
            MySTM.PlayerStop(oMySession, False)
            MySTM.PlayerSeek(oMySession, -1)
        End If

    End Sub


    Private Sub btnStartActivity_ButtonMouseClick(sender As Object) Handles btnStartActivity.ButtonMouseClick
        ' The first Start, from RecordingIDDone, re-checks the IDs and then begins the exam. Later
        ' clicks alternate between pause and continue. In any other state the click does nothing.
        Select Case m_CurrentState
            Case TestState.RecordingIDDone
                If Not IsIDsReady() Then
                    btnStartActivity.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                    If ShowIDsNotReadyMessage() Then
                        ChangeTestState(TestState.AskingID)
                    End If
                Else
                    ' The buttons are locked before the session starts playing and student tracks
                    ' start recording.
                    ChangeTestState(TestState.ExamStarted)

                    ' activity start starts student recording
                    oMySession.Controller.ActivityView.ClearingOldFileDenied = True
                    oMySession.State = SessionStates.Play
                    btnPauseRecord.ButtonState = CmdButton.CmdButton.ButtonStateType.NonActive
                    btnPauseRecord.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")

                    oMySession.Activity.RecordStudentTrack = True
                    MySTM.PlayerSeek(oMySession, -1)
                    MySTM.PlayerRecOwnVoice(oMySession)

                End If

            Case TestState.ExamPaused
                ChangeTestState(TestState.ExamStarted)
                oMySession.State = SessionStates.Play

            Case TestState.ExamStarted
                ChangeTestState(TestState.ExamPaused)
                oMySession.State = SessionStates.Pause
        End Select
    End Sub

    ''' <summary>
    ''' Returns to Idle, stops the session and turns off student track recording. TestIDs are not
    ''' cleared here.
    ''' </summary>
    Private Sub btnEndActivity_ButtonMouseClick(sender As Object) Handles btnEndActivity.ButtonMouseClick
        ChangeTestState(TestState.Idle)
        oMySession.State = SessionStates.Stop

        oMySession.Activity.RecordStudentTrack = False
    End Sub

#End Region


End Class
