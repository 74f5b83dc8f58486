' Adds replay, lock/free and pause-recording buttons to the base activity view's background panel,
' placed above the base start and end buttons, and keeps every button's enabled state and caption
' in line with the session state and connection. The start and end click handlers only assign
' Session.State, while SessionStateChanged enables buttons and starts or stops VoIP master-track
' recording for each state. The bPaused flag carries the pause from the paused state into the
' stopped state, so recording is stopped only once. Toggle captions are chosen from the buttons'
' current ButtonState, both on culture change and on click.
Imports Tutor400.GUICommon
Public Class clsInterpretingActivityView
    Inherits clsActivityView

    ''' <summary>
    ''' The lock/free and pause-recording buttons are state switches, so ButtonState2 marks their
    ''' pressed position, and captions elsewhere are chosen from it.
    ''' </summary>
    Private WithEvents btnFreeLock As New CmdButton.CmdButton
    Private WithEvents btnReplay As New CmdButton.CmdButton
    Private WithEvents btnPauseRecording As New CmdButton.CmdButton
    ''' <summary>
    ''' Set True only while the session is paused, because pausing has already stopped VoIP
    ''' recording and the stopped state must not stop it a second time.
    ''' </summary>
    Private bPaused As Boolean
#Region "Activity view overrides"

    ' Creation of child windows
    Public Overrides Sub Initialize()
        MyBase.Initialize()

        With btnReplay
            picActBG.Controls.Add(btnReplay)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            ' Centres the replay button horizontally, 30 pixels above the panel's bottom edge. The
            ' Double from "/" is rounded to an Integer with ties to even, so a 300-wide panel and
            ' a 75-wide button give X = 112.5, which becomes 112.
            .Location = New Point((.Parent.Width - .Width) / 2, picActBG.Height - .Height - 30)
            .Visible = True
            .Enabled = False
        End With

        With btnFreeLock
            picActBG.Controls.Add(btnFreeLock)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonStateSwitch
            ' The buttons are stacked upward from replay: lock/free 3 pixels above it,
            ' pause-recording 3 above that, then start 5 above pause-recording. Each Top depends
            ' on the button placed before it, so this order must be kept.
            .Location = New Point(21, btnReplay.Top - .Height - 3)
            .Visible = True
            .Enabled = False
        End With

        With btnPauseRecording
            picActBG.Controls.Add(btnPauseRecording)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonStateSwitch
            .Location = New Point(21, btnFreeLock.Top - .Height - 3)
            .Visible = True
            .Enabled = False
        End With

        With btnStartActivity
            picActBG.Controls.Add(btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonMomentary
            .Location = New Point(btnPauseRecording.Left, btnPauseRecording.Top - .Height - 5)
            .Visible = True
            .Enabled = APPMODEL.Connected
        End With


        With btnEndActivity
            picActBG.Controls.Add(btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonMomentary
            ' End sits right of Start and overlaps it by one pixel. With Start at Left 21 and
            ' Width 75, End's Left is 95.
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            .Enabled = False
        End With

        ' Finally run the culture change related stuff for the startup:
        CultureChanged()
    End Sub

    Public Overrides Sub Dispose()
        ' Disposes this view's own buttons before the base view is disposed.
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub

    Private Overloads Sub Dispose(disposing As Boolean)
        If disposing Then
            btnEndActivity.Dispose()
            btnStartActivity.Dispose()
            btnFreeLock.Dispose()
            btnReplay.Dispose()
            btnPauseRecording.Dispose()
        End If
    End Sub

    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()
        ' Rebuilds the captions from the current state instead of resetting them, so after a
        ' language change a switched toggle still shows the caption for its current position.
        UpdateStateButtonTexts(Session.State)
        If btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState2 Then
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        btnReplay.ButtonText = LOCAL.Text("ACT_BTN_REPLAY", "Replay")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        If btnPauseRecording.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState2 Then
            btnPauseRecording.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_CONT", "Resume recording")
        Else
            btnPauseRecording.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
        End If
    End Sub

    Friend Overrides Sub ConnectionChanged(bConnected As Boolean)
        ' Disables the whole panel when the connection drops, then reruns the state logic so each
        ' button's enabled flag picks up the new is_connection value.
        picActBG.Enabled = bConnected
        SessionStateChanged(Session.State)
    End Sub

    Public Overrides Sub PlayerLock_Changed(iLockState As Integer)
        ' A nonzero lock state puts the button in ButtonState2 with the "Free" caption; zero puts
        ' it back in ButtonState0 with "Lock". ButtonRefresh then redraws it.
        If iLockState <> 0 Then
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState2
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState0
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        btnFreeLock.ButtonRefresh()
        MyBase.PlayerLock_Changed(iLockState)
    End Sub

    Friend Overrides Sub SessionStateChanged(iState As Enums.SessionStates)
        Select Case iState
            ' For the not-loaded state the base handler runs first. The other states set their
            ' buttons before calling it.
            Case Enums.SessionStates.sesNotLoaded
                MyBase.SessionStateChanged(iState)
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                bPaused = False
                btnPauseRecording.Enabled = False
                btnPauseRecording.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState0
                btnPauseRecording.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
            Case Enums.SessionStates.sesRunning
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnEndActivity.Enabled = True
                ' Start acts as Pause while running, so it is enabled only when connected and
                ' pausing is not denied.
                btnStartActivity.Enabled = is_connection And Not PauseDenied
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection
                If is_connection Then Session.SetSTMProperty("player_locked", Enums.GetPlayerLockRegularActivity(), True, False)

                MyBase.SessionStateChanged(iState)
                If is_connection Then
                    ' VoIP master-track recording starts only when the pause-recording switch is
                    ' in its zero state, so a recording pause chosen by the user carries over into
                    ' each resumed run.
                    If is_voip_source AndAlso (Model.RecordMasterTrack And CType(btnPauseRecording.ButtonState, Boolean) = False) Then MySTM.PlayerRecVoip(Session)
                    Session.Activity.CollectOtherTypes = False
                End If
                bPaused = False
                btnPauseRecording.Enabled = True
            Case Enums.SessionStates.sesPaused
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection
                If is_connection Then
                    ' Pausing the session stops VoIP master-track recording, and bPaused records
                    ' that this has been done.
                    If is_voip_source AndAlso Model.RecordMasterTrack Then MySTM.PlayerRecVoipStop(Session)
                End If

                MyBase.SessionStateChanged(iState)
                bPaused = True
                ' The pause-recording button is disabled while paused but keeps its ButtonState,
                ' which the running state reads when the session resumes.
                btnPauseRecording.Enabled = False
            Case Enums.SessionStates.sesStopped
                btnFreeLock.Enabled = is_connection
                btnReplay.Enabled = IsReplayPossible()
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                If is_connection Then
                    If is_voip_source AndAlso Model.RecordMasterTrack Then
                        ' Stops recording only if no pause came first, because the paused state
                        ' has already stopped it.
                        If Not bPaused Then MySTM.PlayerRecVoipStop(Session)
                    End If
                End If

                MyBase.SessionStateChanged(iState)
                bPaused = False
                btnPauseRecording.Enabled = False
                ' The recording switch is reset to its zero position so the next run starts
                ' recording again.
                btnPauseRecording.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState0
                btnPauseRecording.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
        End Select
    End Sub

    Public Overrides Sub PauseActivity(bPause As Boolean)
        MyBase.PauseActivity(bPause)
        ' After a pause caused by a call, start and end are both disabled, so the user can't
        ' resume or end the session while the call is active.
        If Session.State = Enums.SessionStates.sesPaused AndAlso Session.is_PausedByCall Then
            btnStartActivity.Enabled = False
            btnEndActivity.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sets only the start button's caption, one caption per session state. CultureChanged uses it
    ''' to relocalise that caption.
    ''' </summary>
    Private Sub UpdateStateButtonTexts(iState As Enums.SessionStates)
        Select Case iState
            Case Enums.SessionStates.sesNotLoaded
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case Enums.SessionStates.sesRunning
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case Enums.SessionStates.sesPaused
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case Enums.SessionStates.sesStopped
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        End Select
    End Sub

    Friend Overrides Sub StudentSelectionStarted()
        MyBase.StudentSelectionStarted()
        ' Start is blocked while students are being chosen and re-enabled afterward according to
        ' the connection alone.
        btnStartActivity.Enabled = False
    End Sub

    Friend Overrides Sub StudentSelectionEnded()
        MyBase.StudentSelectionEnded()
        btnStartActivity.Enabled = is_connection
    End Sub

    Friend Overrides Sub AudioSourceChanged()
        MyBase.AudioSourceChanged()
    End Sub

#End Region

#Region "ButtonClicks"
    Private Sub btnStartActivity_ButtonMouseClick(sender As Object) Handles btnStartActivity.ButtonMouseClick
        Select Case Session.State
            Case Enums.SessionStates.sesNotLoaded
                ' Starting from not-loaded or stopped needs students in the session and a ready
                ' audio source. If either is missing, the click changes nothing.
                If (IsStudentsInSession() AndAlso IsAudioSourceReady()) Then Session.State = Enums.SessionStates.sesRunning
            Case Enums.SessionStates.sesPaused
                ' When the session resumes from pause, active calls are ended before it runs
                ' again.
                EndActiveCalls()
                Session.State = Enums.SessionStates.sesRunning
            Case Enums.SessionStates.sesStopped
                If (IsStudentsInSession() AndAlso IsAudioSourceReady()) Then Session.State = Enums.SessionStates.sesRunning

            Case Enums.SessionStates.sesRunning
                Session.State = Enums.SessionStates.sesPaused
        End Select
    End Sub
#End Region

    Private Sub btnEndActivity_ButtonMouseClick(sender As Object) Handles btnEndActivity.ButtonMouseClick
        Session.State = Enums.SessionStates.sesStopped
    End Sub

#Region "Special buttons"

    Private Sub btnReplay_ButtonMouseClick(sender As Object) Handles btnReplay.ButtonMouseClick
        ' Stops the player and then starts it again, so a replay starts a new playback instead of
        ' continuing the current one.
        MySTM.PlayerStop(Session, False)
        MySTM.PlayerStart(Session)
    End Sub

    Private Sub btnPauseRecording_ButtonMouseClick(sender As Object) Handles btnPauseRecording.ButtonMouseClick
        ' The handler reads the position the switch has just taken. ButtonState2 means the user
        ' paused recording, so own-voice recording stops. The zero position resumes it, and
        ' is_voip_source is passed on to the recording call.
        If btnPauseRecording.ButtonState = CmdButton.CmdButton.ButtonStateType.ButtonState2 Then
            btnPauseRecording.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_CONT", "Resume recording")
            MySTM.PlayerRecOwnVoiceStop(Session, True)
        Else
            btnPauseRecording.ButtonText = LOCAL.Text("ACT_AP_BTN_REC_PAUSE", "Pause recording")
            MySTM.PlayerRecOwnVoice(Session, is_voip_source)
        End If
    End Sub
#End Region


End Class
