' Teacher-side view for a listening comprehension activity. Initialize builds and stacks the
' controls on picActBG, then CultureChanged fills their texts. Clicking Start or End only assigns
' Session.State. SessionStateChanged then sets each button's enabled state and text for that
' state, sends the "player_locked" value, and starts or stops the VoIP master-track recording. The
' exam-mode checkboxes feed GetExamModeLocks and IsExamModePlayOnce, which decide what lock value
' is sent and whether Free/Lock and Replay are offered after the activity finishes.
Imports CmdButton
Imports GUICommon
Imports Microsoft.VisualBasic.CompilerServices

'-------------------------------------------------------------------------
' long listening comprehension activity view
'
Public Class clsListeningCompActivityView
    Inherits clsActivityView

    ''' <summary>
    ''' Switch-style button whose ON state means the students' players are locked. CultureChanged
    ''' and SessionStateChanged read that state, and PlayerLock_Changed writes it.
    ''' </summary>
    Private WithEvents btnFreeLock As New CmdButton.CmdButton
    Private WithEvents btnReplay As New CmdButton.CmdButton

    ''' <summary>
    ''' Its checked state is copied into Session.Activity.RecordMasterTrack by its CheckedChanged
    ''' handler.
    ''' </summary>
    Private WithEvents chkRecordMasterTrack As New CheckBox

    'Exam mode checkboxes
    Private WithEvents chkLocksMain As New CheckBox
    ''' <summary>
    ''' The sub-option checkboxes raise no handled events here; their Enabled value is driven
    ''' entirely by the chkLocksMain handlers.
    ''' </summary>
    Private chkLocksPlayOnce As New CheckBox
    Private chkLocksBookmarks As New CheckBox
    Private chkLocksMenu As New CheckBox
    Private chkLocksMinAndClose As New CheckBox
    Private chkLocksSidetone As New CheckBox

    '--------------------------------------------------------------------------------------
    Public Overrides Sub Initialize()

        MyBase.Initialize()
        With chkRecordMasterTrack
            picActBG.Controls.Add(chkRecordMasterTrack)
            .Parent = picActBG
            .Height += 2
            ' Each checkbox below takes its Y from the control placed just before it, so this
            ' block order fixes the vertical layout; for example, with ActivityAreaTop 40 the exam
            ' boxes land at 70, 90, 110 and so on.
            .Location = New Point(LabelLeft, ActivityAreaTop)
            .Width = .Parent.Width - .Left
            .Checked = False
            .Enabled = APPMODEL.RecordingEnabled
            .Cursor = Cursors.Default
        End With

        'listening comprehension exam mode checkboxes
        With chkLocksMain
            picActBG.Controls.Add(chkRecordMasterTrack)
            .Parent = picActBG
            .Height += 2
            .Location = New Point(LabelLeft, chkRecordMasterTrack.Location.Y + 30)
            .Width = .Parent.Width - .Left
            .Checked = False
            .Enabled = False
            .Cursor = Cursors.Default
        End With
        With chkLocksPlayOnce
            picActBG.Controls.Add(chkLocksPlayOnce)
            .Parent = picActBG
            .Height += 2
            ' Sub-options are indented 20 pixels under the main exam-mode box and spaced 20 pixels
            ' apart. They start checked but disabled until exam mode is ticked.
            .Location = New Point(LabelLeft + 20, chkLocksMain.Location.Y + 20)
            .Width = .Parent.Width - .Left
            .Checked = True
            .Enabled = False
            .Cursor = Cursors.Default
        End With
        With chkLocksBookmarks
            picActBG.Controls.Add(chkLocksBookmarks)
            .Parent = picActBG
            .Height += 2
            .Location = New Point(LabelLeft + 20, chkLocksPlayOnce.Location.Y + 20)
            .Width = .Parent.Width - .Left
            .Checked = True
            .Enabled = False
            .Cursor = Cursors.Default
        End With
        With chkLocksMenu
            picActBG.Controls.Add(chkLocksMenu)
            .Parent = picActBG
            .Height += 2
            .Location = New Point(LabelLeft + 20, chkLocksBookmarks.Location.Y + 20)
            .Width = .Parent.Width - .Left
            .Checked = True
            .Enabled = False
            .Cursor = Cursors.Default
        End With
        With chkLocksMinAndClose
            picActBG.Controls.Add(chkLocksMinAndClose)
            .Parent = picActBG
            .Height += 2
            .Location = New Point(LabelLeft + 20, chkLocksMenu.Location.Y + 20)
            .Width = .Parent.Width - .Left
            .Checked = True
            .Enabled = False
            .Cursor = Cursors.Default
        End With
        With chkLocksSidetone
            picActBG.Controls.Add(chkLocksSidetone)
            .Parent = picActBG
            .Height += 2
            .Location = New Point(LabelLeft + 20, chkLocksMinAndClose.Location.Y + 20)
            .Width = .Parent.Width - .Left
            .Checked = True
            .Enabled = False
            .Cursor = Cursors.Default
        End With

        With btnReplay
            picActBG.Controls.Add(btnReplay)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            ' The button is centred horizontally and sits 30 pixels above the panel bottom; with a
            ' 400 wide panel and a 75 wide button, (400-75)/2 = 162.5, which CInt rounds to the
            ' even value 162.
            .Location = New Point(CInt((.Parent.Width - .Width) / 2), picActBG.Height - .Height - 30)
            .Visible = True
            .Enabled = False
        End With

        With btnFreeLock
            picActBG.Controls.Add(btnFreeLock)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.BEHAVE_SWITCH
            ' Buttons are stacked upwards from Replay with a 5 pixel gap: with Replay.Top 250 and
            ' a height of 20, Free/Lock gets Top 225. Replay must therefore be placed before this
            ' line.
            .Location = New Point(21, btnReplay.Top - .Height - 5)
            .Visible = True
            .Enabled = False
        End With

        With btnStartActivity
            picActBG.Controls.Add(btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.BEHAVE_PUSH
            ' Start sits above Free/Lock at the same left edge, so Free/Lock has to be positioned
            ' first.
            .Location = New Point((btnFreeLock.Left), btnFreeLock.Top - .Height - 5)
            .Visible = True
            .Enabled = APPMODEL.Connected
        End With

        ' setup whatever was needed for end button
        With btnEndActivity
            picActBG.Controls.Add(btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.BEHAVE_PUSH
            ' End is placed to the right of Start, overlapping it by one pixel, so the two buttons
            ' read as a joined pair.
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            .Enabled = False
        End With

        ' Called last because it sets the texts of every control created above.
        CultureChanged()

    End Sub
    Public Overrides Sub Dispose()

        ' Releases the four command buttons before the base class disposes its own resources.
        Dispose(True)
        MyBase.Dispose()
        ' Take yourself off the Finalization queue 
        ' to prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub
    ' Dispose(Boolean disposing) executes in two distinct scenarios.
    ' If disposing equals True, the method has been called directly
    ' Each class should have a Dispose method that
    ' calls this overloaded routine
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Child controls are released only when disposal was requested explicitly, not from
        ' finalization.
        If disposing Then
            Try
                btnEndActivity.Dispose()
                btnStartActivity.Dispose()
                btnFreeLock.Dispose()
                btnReplay.Dispose()
            Finally
                MyBase.Dispose()
            End Try
        End If
    End Sub
    Friend Overrides Sub AudioSourceChanged()
        MyBase.AudioSourceChanged()
        ' Nothing here changes when recording is disabled, so the checkboxes keep whatever state
        ' Initialize or SessionStateChanged gave them.
        If APPMODEL.RecordingEnabled Then
            If (Not chkRecordMasterTrack Is Nothing) Then
                Dim bEnable As Boolean
                bEnable = IsAudioSourceSentThroughVoipTube
                ' A source that does not go through the VoIP path cannot be recorded, so the box
                ' is forced unchecked as well as disabled. A VoIP source re-enables it but leaves
                ' the tick as the teacher last set it.
                If (Not bEnable) Then chkRecordMasterTrack.Checked = bEnable
                chkRecordMasterTrack.Enabled = bEnable
            End If

            'Exam mode locks checkboxes
            Dim bEnableSecondaryLocks As Boolean = Not Session.AudioSource Is Nothing AndAlso Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)

            ' Exam mode applies only to file sources; the whole group is hidden for any other
            ' source or when no source is selected.
            chkLocksMain.Visible = bEnableSecondaryLocks
            chkLocksPlayOnce.Visible = bEnableSecondaryLocks
            chkLocksBookmarks.Visible = bEnableSecondaryLocks
            chkLocksMenu.Visible = bEnableSecondaryLocks
            chkLocksMinAndClose.Visible = bEnableSecondaryLocks
            chkLocksSidetone.Visible = bEnableSecondaryLocks

            chkLocksMain.Enabled = bEnableSecondaryLocks
            ' Switching away from a file source clears exam mode, while staying on a file source
            ' keeps the teacher's earlier choice.
            chkLocksMain.Checked = bEnableSecondaryLocks AndAlso chkLocksMain.Checked

        End If

    End Sub
    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()

        ' Refreshes the Start button text for the current state, since that text depends on the
        ' session state rather than being fixed.
        UpdateStateButtonTexts(Session.State)
        ' ON means the players are currently locked, so the button offers the opposite action,
        ' "Free".
        If btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.BUTTON_STATE_ON Then
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        btnReplay.ButtonText = LOCAL.Text("ACT_BTN_REPLAY", "Replay")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        chkRecordMasterTrack.Text = LOCAL.Text("ACT_CHK_RECMASTERTRACK", "Students to record program")

        'Exam mode checkbox texts
        chkLocksMain.Text = LOCAL.Text("ACT_CHK_LISTENING_lOCK_MAIN", "Examination mode??")
        chkLocksPlayOnce.Text = LOCAL.Text("ACT_CHK_LISTENING_LOCK_PLAYONCE", "Play one time only")
        chkLocksBookmarks.Text = LOCAL.Text("ACT_CHK_LISTENING_LOCK_BOOKMARKS", "Bookmarks disabled")
        chkLocksMenu.Text = LOCAL.Text("ACT_CHK_LISTENING_LOCK_MENU", "Menu options disabled")
        chkLocksMinAndClose.Text = LOCAL.Text("ACT_CHK_LISTENING_LOCK_MINANDCLOSE", "Minimize and close disabled")
        chkLocksSidetone.Text = LOCAL.Text("ACT_CHK_LISTENING_LOCK_SIDETONE", "Sidetone disabled")
    End Sub
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        ' Re-running the state logic makes every button re-evaluate is_connection after the link
        ' goes up or down.
        picActBG.Enabled = bConnected
        SessionStateChanged(Session.State)
    End Sub
    ''' <summary>
    ''' Returns True only when the source is a file, exam mode is ticked, and "play one time only"
    ''' is ticked; any missing condition returns False.
    ''' </summary>
    Private Function IsExamModePlayOnce() As Boolean
        If (Not Session.AudioSource Is Nothing) Then
            If (Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)) Then
                If (Me.chkLocksMain.Checked) Then
                    Return Me.chkLocksPlayOnce.Checked
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds the value written to the "player_locked" property. Without a file source, exam mode
    ''' or a connection, it returns the regular-activity lock value unchanged.
    ''' </summary>
    Private Function GetExamModeLocks() As Integer
        If (Not Session.AudioSource Is Nothing) Then
            If (Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)) Then
                If (Me.chkLocksMain.Checked) AndAlso (Me.is_connection) Then
                    Dim iLocks As Integer = Enums.GetPlayerLockRegularActivity()

                    ' Each unticked option flips its bit (2, 4 or 8) in the regular value.
                    ' Sidetone works the other way and flips bit 16 when ticked; for example,
                    ' bookmarks unticked and sidetone ticked give R Xor 2 Xor 16. The play-once
                    ' option never changes the bits and is handled by IsExamModePlayOnce instead.
                    If Not Me.chkLocksBookmarks.Checked Then iLocks = iLocks Xor 2
                    If Not Me.chkLocksMenu.Checked Then iLocks = iLocks Xor 4
                    If Not Me.chkLocksMinAndClose.Checked Then iLocks = iLocks Xor 8
                    If (Me.chkLocksSidetone.Checked) Then iLocks = iLocks Xor 16

                    Return iLocks
                End If
            End If
        End If
        Return Enums.GetPlayerLockRegularActivity()
    End Function

    ''' <summary>
    ''' True while a pause has already stopped the VoIP recording, so that finishing from the paused
    ''' state does not stop it a second time.
    ''' </summary>
    Dim m_bRecPaused As Boolean = False

    Friend Overrides Sub SessionStateChanged(ByVal iState As Enums.SessionStates)


        ' When recording is disabled the master-track box is always left disabled in the stopped
        ' and finished states.
        Dim bIsAudioSourceSentThroughVoipTube As Boolean
        If (APPMODEL.RecordingEnabled) Then
            bIsAudioSourceSentThroughVoipTube = Me.IsAudioSourceSentThroughVoipTube
        Else
            bIsAudioSourceSentThroughVoipTube = False
        End If

        Select Case iState
            Case Enums.SessionStates.SESSION_STATE_STOPPED
                ' In the stopped state the base class is notified before the buttons are set,
                ' whereas the other states notify it after their own work.
                MyBase.SessionStateChanged(iState)
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                chkRecordMasterTrack.Enabled = bIsAudioSourceSentThroughVoipTube
                ' Exam mode can be changed only while the players are locked and the source is a
                ' file.
                chkLocksMain.Enabled = (btnFreeLock.ButtonState.Equals(CmdButton.CmdButton.ButtonStateType.BUTTON_STATE_ON)) AndAlso (is_file_source)

            Case Enums.SessionStates.SESSION_STATE_STARTED
                btnFreeLock.Enabled = False
                ' Starting always marks the players as locked, so the lock value sent next and the
                ' button state agree.
                btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.BUTTON_STATE_ON
                btnReplay.Enabled = False
                btnEndActivity.Enabled = True
                ' Start turns into Pause, and stays disabled when pausing is denied for this
                ' session.
                btnStartActivity.Enabled = is_connection And (Not Me.PauseDenied)
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection
                chkRecordMasterTrack.Enabled = False
                chkLocksMain.Enabled = False
                ' The lock value is sent before the base class handles the state change, so
                ' students are locked by the time playback begins.
                Session.SetSTMProperty("player_locked", GetExamModeLocks(), True, False)
                MyBase.SessionStateChanged(iState)
                ' start recording if it's a Voip session
                If is_connection AndAlso is_voip_source AndAlso Model.RecordMasterTrack Then
                    ' Master-track recording of a VoIP source starts only when connected and when
                    ' the model asks for it.
                    MySTM.PlayerRecVoip(Session)
                End If
                m_bRecPaused = False

            Case Enums.SessionStates.SESSION_STATE_PAUSED
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection
                chkRecordMasterTrack.Enabled = False
                chkLocksMain.Enabled = False
                ' if it's a Voip session
                If is_connection AndAlso is_voip_source AndAlso Model.RecordMasterTrack Then
                    ' Pausing stops the VoIP recording; m_bRecPaused records this so that the
                    ' finished state skips a second stop.
                    MySTM.PlayerRecVoipStop(Session)
                End If
                MyBase.SessionStateChanged(iState)
                m_bRecPaused = True
            Case Enums.SessionStates.SESSION_STATE_FINISHED
                ' In play-once exam mode both Free/Lock and Replay stay disabled after finishing,
                ' so the file cannot be heard again.
                btnFreeLock.Enabled = is_connection AndAlso Not IsExamModePlayOnce()
                btnReplay.Enabled = IsReplayPossible() AndAlso Not IsExamModePlayOnce()
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                chkRecordMasterTrack.Enabled = bIsAudioSourceSentThroughVoipTube
                ' Unlike the stopped state, this checks only the lock state and not the source
                ' type.
                chkLocksMain.Enabled = (btnFreeLock.ButtonState.Equals(CmdButton.CmdButton.ButtonStateType.BUTTON_STATE_ON))
                ' stop if it's a Voip session
                If is_connection AndAlso is_voip_source AndAlso Model.RecordMasterTrack Then
                    ' The recording is stopped only if the paused state has not already stopped
                    ' it.
                    If (Not m_bRecPaused) Then MySTM.PlayerRecVoipStop(Session)
                End If
                MyBase.SessionStateChanged(iState)
                m_bRecPaused = False
        End Select
    End Sub
    Public Overrides Sub PlayerLock_Changed(ByVal iLockState As Integer)

        ' Any nonzero lock value counts as locked, because the integer is converted to Boolean.
        If (iLockState) Then
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.BUTTON_STATE_ON
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.BUTTON_STATE_OFF
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        ' Repaints the button so the new state and text show at once.
        btnFreeLock.ButtonRefresh()
        MyBase.PlayerLock_Changed(iLockState)

    End Sub
    Public Overrides Sub PauseActivity(ByVal bPause As Boolean)
        MyBase.PauseActivity(bPause)

        ' A pause caused by a call disables both Start and End, so the activity cannot be resumed
        ' or ended from here while that pause lasts.
        If Session.State = Enums.SessionStates.SESSION_STATE_PAUSED AndAlso Session.is_PausedByCall Then
            btnStartActivity.Enabled = False
            btnEndActivity.Enabled = False
        End If

    End Sub
    Friend Overrides Sub StudentSelectionStarted()

        MyBase.StudentSelectionStarted()
        ' Start stays disabled while students are being selected and comes back only if the
        ' connection is up.
        btnStartActivity.Enabled = False
    End Sub
    Friend Overrides Sub StudentSelectionEnded()
        MyBase.StudentSelectionEnded()
        btnStartActivity.Enabled = is_connection
    End Sub

    ''' <summary>
    ''' Stopped and Finished share the "Start" text; Paused shows "Continue", which resumes the
    ''' activity.
    ''' </summary>
    Private Sub UpdateStateButtonTexts(ByVal iState As Enums.SessionStates)
        ' update texts for the state buttons
        Select Case iState
            Case Enums.SessionStates.SESSION_STATE_STOPPED
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case Enums.SessionStates.SESSION_STATE_STARTED
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case Enums.SessionStates.SESSION_STATE_PAUSED
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case Enums.SessionStates.SESSION_STATE_FINISHED
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        End Select
    End Sub
    '--------------------------------------------------------------------------------------
    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As System.Object) Handles btnStartActivity.ButtonMouseClick
        ' One button cycles through Start, Pause and Continue according to the current session
        ' state.
        Select Case Session.State
            Case GUICommon.Enums.SessionStates.SESSION_STATE_PAUSED
                ' Active calls are ended before resuming, so the session does not restart while a
                ' call is still open.
                EndActiveCalls()
                Session.State = GUICommon.Enums.SessionStates.SESSION_STATE_STARTED

            Case GUICommon.Enums.SessionStates.SESSION_STATE_STOPPED, GUICommon.Enums.SessionStates.SESSION_STATE_FINISHED
                ' Starting requires students in the session, a selected media source and a ready
                ' audio source; if any check fails, the state is left unchanged.
                If IsStudentsInSession() AndAlso IsMediaSourceSelected() AndAlso IsAudioSourceReady() Then
                    Session.State = GUICommon.Enums.SessionStates.SESSION_STATE_STARTED
                End If

            Case GUICommon.Enums.SessionStates.SESSION_STATE_STARTED
                Session.State = GUICommon.Enums.SessionStates.SESSION_STATE_PAUSED
        End Select

    End Sub
    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As System.Object) Handles btnEndActivity.ButtonMouseClick
        ' Setting the state to finished triggers SessionStateChanged's finished branch, which
        ' resets the buttons and stops any recording.
        Session.State = GUICommon.Enums.SessionStates.SESSION_STATE_FINISHED
    End Sub

    '-----------------------------------------------------------------------
    ' Event: Lock checkbox changed status
    '-----------------------------------------------------------------------
    Private Sub chkMainLock_CheckedChanged(ByVal sender As Object, ByVal args As EventArgs) Handles chkLocksMain.CheckedChanged
        ' Ticking exam mode makes every sub-option editable, and unticking it disables them all
        ' while keeping their ticks.
        chkLocksPlayOnce.Enabled = chkLocksMain.Checked
        chkLocksBookmarks.Enabled = chkLocksMain.Checked
        chkLocksMenu.Enabled = chkLocksMain.Checked
        chkLocksMinAndClose.Enabled = chkLocksMain.Checked
        chkLocksSidetone.Enabled = chkLocksMain.Checked
    End Sub
    Private Sub chkMainLock_EnabledChanged(ByVal sender As Object, ByVal args As EventArgs) Handles chkLocksMain.EnabledChanged
        ' A sub-option is editable only while the main box is both enabled and ticked, so
        ' disabling the main box freezes the sub-options too.
        chkLocksPlayOnce.Enabled = chkLocksMain.Enabled And chkLocksMain.Checked
        chkLocksBookmarks.Enabled = chkLocksMain.Enabled And chkLocksMain.Checked
        chkLocksMenu.Enabled = chkLocksMain.Enabled And chkLocksMain.Checked
        chkLocksMinAndClose.Enabled = chkLocksMain.Enabled And chkLocksMain.Checked
        chkLocksSidetone.Enabled = chkLocksMain.Enabled And chkLocksMain.Checked
    End Sub

    Private Sub FreeLock_ButtonMouseClick(ByVal sender As Object) Handles btnFreeLock.ButtonMouseClick
        ' Acts as a toggle: a nonzero current lock value frees the players by sending 0, otherwise
        ' the exam-mode or regular lock value is sent.
        If CInt(Session.GetSTMProperty("player_locked")) Then
            Session.SetSTMProperty("player_locked", 0, True, False)
        Else
            Session.SetSTMProperty("player_locked", GetExamModeLocks(), True, False)
        End If
    End Sub

    Private Sub btnReplay_ButtonMouseClick(ByVal sender As Object) Handles btnReplay.ButtonMouseClick
        ' Replays the programme for this session by stopping the player and starting it again.
        MySTM.PlayerStop(Me.Session, False)
        MySTM.PlayerStart(Me.Session)
    End Sub
    Private Sub chkRecordMasterTrack_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRecordMasterTrack.CheckedChanged
        ' The activity setting follows the checkbox directly, so the last tick before starting is
        ' what the activity holds.
        Me.Session.Activity.RecordMasterTrack = CType(Me.chkRecordMasterTrack, CheckBox).Checked
    End Sub
End Class
