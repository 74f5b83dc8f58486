' Tutor-side view for an activity in which accepted students are split into groups, each group
' becomes an STM discussion session, and webcam recording runs per group while the session is
' running. Initialize lays out the grouping controls, the start and end buttons and the recording
' options, then applies localized texts. The Fixed, Random and Select buttons build groups through
' MakeGroups or through repeated SelectedStudentChanged calls. Each group passes through
' CreateGroup, which files it in myGroups and APPMODEL.Groups and asks STM for a session.
' SessionStateChanged turns the Running, Paused and Completed states into STM property changes,
' webcam start or stop and group audio open or close. myGroups, m_oCurrentGroup,
' m_iGroupLabelCounter and IsPauseState are shared across these paths.
Imports System.Threading
Imports System.Windows.Forms.Cursors
Imports Tutor400.modMain
Imports BrandPridelio.TutorCommon
Imports GUICommon
Imports Tutor400.clsUser
Imports System.Globalization

Public Class clsVideoPairingActivityView

    Inherits clsActivityView

    ''' <summary>
    ''' Never placed in a container here; only its enabled state, pressed state and text are driven,
    ''' by SessionStateChanged and PlayerLock_Changed.
    ''' </summary>
    Private WithEvents btnFreeLock As New CmdButton.CmdButton
    Private WithEvents btnReplay As New CmdButton.CmdButton
    ''' <summary>
    ''' The text box and the track bar mirror each other: each one's change handler goes through
    ''' UpdateGroupSizeInfo, which clamps the value and writes it back to both.
    ''' </summary>
    Private WithEvents txtGroupSize As New TextBox, tbGroupSize As New TrackBar
    Private lblGroupSize As New Label, lblGrouping As New Label, pnlFixedGroupSize As New Panel
    Private WithEvents btnFixed As New CmdButton.CmdButton
    Private WithEvents btnSelect As New CmdButton.CmdButton
    Private WithEvents btnRandom As New CmdButton.CmdButton

    ''' <summary>
    ''' Group being filled during manual selection, or the single group left by MakeGroups when it
    ''' formed only one. SelectedStudentChanged compares clicked students against it and adds them
    ''' to it.
    ''' </summary>
    Private m_oCurrentGroup As clsGroup
    ''' <summary>
    ''' Groups created by this view, keyed by group ID formatted with the invariant culture.
    ''' SessionStateChanged and OpenGroupAudios iterate it to start and stop webcams and audio, and
    ''' StartButtonEnable uses its count.
    ''' </summary>
    Private myGroups As New SortedList 'of DiscussionActivityGroups'
    ''' <summary>
    ''' Numeric suffix for group labels. It goes up once per group, when the group gets its first
    ''' label, and is reset to 0 in Initialize and RemoveAllSTMGroups.
    ''' </summary>
    Private m_iGroupLabelCounter As Integer
    ''' <summary>
    ''' One-shot timer started on completion. Its Tick handler stops it and then re-enables the
    ''' start button from the connection flag.
    ''' </summary>
    Private WithEvents m_StartButtonTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' pnlOptionControls has no initializer; CreateOptionControls creates it on first use.
    ''' </summary>
    Private pnlActivityOptions As New Panel, pnlOptionControls As Panel
    Private WithEvents chkRecordDiscussion As New CheckBox
    Private WithEvents chkFreeRecording As New CheckBox
    Private WithEvents chkRecordScreen As New CheckBox
    Private WithEvents lnkActivityOptions As New Label
    Private WithEvents threadStartActivity As Thread = Nothing

    ''' <summary>
    ''' Controls are placed top to bottom, each positioned from the one above it. Reordering these
    ''' blocks would place controls against bounds that are not set yet.
    ''' </summary>
    Public Overrides Sub Initialize()

        MyBase.Initialize()

        m_iGroupLabelCounter = 0

        ' Title "Grouping options"

        With lblGrouping
            ' beginning of init of label

            picActBG.Controls.Add(lblGrouping)
            .Parent = picActBG
            .Location = New Point(0, 30)
            ' Stretches the control from its left edge to the right edge of its parent.
            .Width = .Parent.Width - .Left
            .Visible = True
            .Cursor = Cursors.Default
            .Height = 15

            ' end of init
        End With


        With pnlFixedGroupSize
            ' beginning of init for panel 

            picActBG.Controls.Add(pnlFixedGroupSize)
            .Parent = picActBG
            .Location = New Point(0, lblGrouping.Bottom + 5)
            .BackColor = BRAND.APPBG_COLOR
            .Width = .Parent.Width - .Left
            .BorderStyle = BorderStyle.Fixed3D
            ' Kept hidden here and shown only after its height is computed from the last button
            ' row below.
            .Visible = False
            .Cursor = Cursors.Default

            ' end of init
        End With

        With lblGroupSize
            ' beginning of init label

            pnlFixedGroupSize.Controls.Add(lblGroupSize)
            .Parent = pnlFixedGroupSize
            ' LabelLeft is the shared left margin for every control inside the group size panel.
            .Location = New Point(LabelLeft, 5)
            .Width = .Parent.Width - .Left

            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft

            ' end of init label
        End With

        With tbGroupSize
            ' beginning of init of track bar (tb)

            pnlFixedGroupSize.Controls.Add(tbGroupSize)
            .Parent = pnlFixedGroupSize
            .AutoSize = False
            .Location = New Point(LabelLeft, lblGroupSize.Bottom + 5)
            .Width = 120
            .Height = 24
            .BackColor = BRAND.APPBG_COLOR
            .TickStyle = TickStyle.None
            ' The track bar tops out at the accepted user count but never below 2. For example, 5
            ' accepted users give a range of 2 to 5, and 0 or 1 users give 2 to 2.
            Dim iL As Integer = Session.Controller.GetAcceptedUsersCount
            .Maximum = CInt(IIf(iL < 2, 2, iL))
            .Minimum = 2
            .LargeChange = 1
            .SmallChange = 1
            .Cursor = Cursors.Default

            ' end of init
        End With

        With txtGroupSize

            ' beginning of init for text box (txt)

            pnlFixedGroupSize.Controls.Add(txtGroupSize)
            .Parent = pnlFixedGroupSize
            ' Setting Text raises the TextChanged handler, which clamps the value through
            ' UpdateGroupSizeInfo and writes it back to the track bar.
            .Text = tbGroupSize.Value.ToString
            .BorderStyle = BorderStyle.Fixed3D
            .Width = 30
            .Height = tbGroupSize.Height
            .TextAlign = HorizontalAlignment.Center
            ' Sits 5 px right of the track bar and 3 px lower, so it lines up with the bar.
            .Location = New Point(tbGroupSize.Left + tbGroupSize.Width + 5, tbGroupSize.Top + 3)
            .Cursor = Cursors.Default

            ' end of init 
        End With

        With btnFixed
            ' beginning of init for button (btn)

            pnlFixedGroupSize.Controls.Add(btnFixed)
            .Parent = pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            ' Icons 85 and 86 are the enabled set for Fixed and Random; EnableActivityControls
            ' swaps them for 93 and 94 when grouping is disabled.
            .ButtonIconIndex = 85
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonBorderLeft = True
            .ButtonText = ""
            .Top = tbGroupSize.Bottom + 10
            .Left = LabelLeft
            .Cursor = Cursors.Default

            ' end of init 
        End With

        With btnRandom
            ' beginning of init for button (btn)

            pnlFixedGroupSize.Controls.Add(btnRandom)
            .Parent = pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 86
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonBorderLeft = True
            .ButtonText = ""
            ' Left is Left + Width - 1, so neighbouring buttons overlap by one pixel and form a
            ' single strip.
            .Location = New Point(btnFixed.Left + btnFixed.Width - 1, btnFixed.Top)
            .Cursor = Cursors.Default

            ' end of init 
        End With

        With btnSelect
            ' beginning of init for button

            pnlFixedGroupSize.Controls.Add(btnSelect)
            .Parent = pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton75_20
            ' Select stays pressed after a click. Its click handler reads ButtonState to tell
            ' entering selection mode from finishing it.
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonRemainsPressed
            .Location = New Point(btnRandom.Left + btnRandom.Width - 1, btnRandom.Top)
            .Cursor = Cursors.Default

        End With

        With pnlFixedGroupSize
            .Visible = True
            ' The panel height fits the last button row plus a 5 px margin, which is why it is set
            ' only after btnSelect is placed.
            .Height = btnSelect.Bottom + 5
        End With

        With btnStartActivity
            ' beginning of init for button (btn)

            picActBG.Controls.Add(btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonOneStateOnly
            ' Anchored 30 px above the bottom of the background, with the End button placed
            ' directly to its right.
            .Location = New Point(21, picActBG.Height - .Height - 30)
            .Visible = True
            .Enabled = APPMODEL.Connected

            ' end of init
        End With

        With btnEndActivity
            ' beginning of init for button

            picActBG.Controls.Add(btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ButtonOneStateOnly
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            ' End starts disabled; SessionStateChanged enables it once the session is running.
            .Enabled = False

            ' end of init
        End With

        With pnlActivityOptions
            ' beginning of init for panel 

            picActBG.Controls.Add(pnlActivityOptions)
            .Parent = picActBG
            ' The options panel sits 70 px below the grouping panel. CreateOptionControls places
            ' its checkbox panel 15 px under this one.
            .Location = New Point(pnlFixedGroupSize.Left, pnlFixedGroupSize.Bottom + 70)
            .BackColor = Color.Transparent
            .Size = New Size(400, 20)
            .Enabled = True
            .Cursor = Cursors.Default

            ' end of init
        End With

        With lnkActivityOptions
            ' beginning of init for link label

            pnlActivityOptions.Controls.Add(lnkActivityOptions)
            .Parent = pnlActivityOptions
            .Location = New Point(0, 0)
            .Width = .Parent.Width - .Left

            ' end of init
        End With

        ' Recording discussions is off by default.
        chkRecordDiscussion.Checked = False

        ' The options panel must be positioned before this call, because the checkbox panel is
        ' placed relative to it. CultureChanged then fills in all texts.
        Me.CreateOptionControls(True)
        Me.CultureChanged()

        cboxMediaSources.Focus()
    End Sub

    ''' <summary>
    ''' Releases this view's controls and groups first, then the base view, then suppresses
    ''' finalization.
    ''' </summary>
    Public Overrides Sub Dispose()
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub

    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            ' Groups are dissolved first, so students leave their STM sessions and the sessions
            ' are deleted before the controls go away.
            Me.RemoveAllSTMGroups()

            btnEndActivity.Dispose()
            btnStartActivity.Dispose()
            btnFreeLock.Dispose()
            btnReplay.Dispose()
            btnFixed.Dispose()
            btnSelect.Dispose()
            btnRandom.Dispose()
            pnlFixedGroupSize.Dispose()
            txtGroupSize.Dispose()
            tbGroupSize.Dispose()
            chkRecordDiscussion.Dispose()
            chkFreeRecording.Dispose()
            chkRecordScreen.Dispose()
            If pnlOptionControls IsNot Nothing Then pnlOptionControls.Dispose()
            lnkActivityOptions.Dispose()
            pnlActivityOptions.Dispose()

            ' Remove recording flag from all users, even if they're disconnected:
            If Session IsNot Nothing Then
                ' Clears both screen-recording STM properties for every accepted user, whether or
                ' not the user is still connected. Each property is checked before removal.
                For Each usr As clsUser In Session.Users.Values
                    ' Remove STM property even is client is disconnected
                    If usr.Accepted Then
                        If usr.GetSTMProperty("RecordScreen") IsNot Nothing Then
                            usr.RemoveSTMProperty("RecordScreen", True)
                        End If
                        If usr.GetSTMProperty("player/collect/screenrec") IsNot Nothing Then
                            usr.RemoveSTMProperty("player/collect/screenrec", True)
                        End If
                    End If
                Next usr
            End If

        End If
    End Sub

    Friend Overrides Sub CultureChanged()

        ' The base texts are applied first. The start button's text depends on the current session
        ' state, so it is delegated to UpdateStateButtonTexts.
        MyBase.CultureChanged()

        Me.UpdateStateButtonTexts(Session.State)

        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")

        lblGrouping.Text = LOCAL.Text("ACT_LBL_GROUPING", "Grouping options")
        lblGroupSize.Text = LOCAL.Text("ACT_RTABLE_GROUP_SIZE", "Select group size")
        ' Fixed and Random show only icons, so all of their wording is in the tooltips.
        btnFixed.ButtonText = ""
        btnFixed.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_FIXED_1", "Grouping method fixed") & vbCrLf & _
                                 LOCAL.Text("ACT_DISC_TTIP_FIXED_2", "Selects students to groups by students position numbers")
        btnRandom.ButtonText = ""
        btnRandom.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_RANDOM_1", "Grouping method random") & vbCrLf & _
                                  LOCAL.Text("ACT_DISC_TTIP_RANDOM_2", "Selects students to groups randomly")
        btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_SELECT", "Select")
        btnSelect.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_FREE_1", "Grouping method free selection") & vbCrLf & _
                                  LOCAL.Text("ACT_DISC_TTIP_FREE_2", "Students will be selected to groups by Tutor")

        ' Activity Options texts
        chkRecordDiscussion.Text = LOCAL.Text("ACT_DISC_RECDISCUSSION", "Record discussions")
        chkFreeRecording.Text = LOCAL.Text("ACT_FREEMODE", "Free mode student recording")
        chkRecordScreen.Text = LOCAL.Text("ACT_RECORD_SCREEN", "Record screen")
        lnkActivityOptions.Text = LOCAL.Text("ACT_RTABLE_LNK_ACTOPTIONS", "Activity options")

    End Sub

    ''' <summary>
    ''' Maps a session state to the start button caption. Completed shows Start, because starting
    ''' again is the next action.
    ''' </summary>
    Private Sub UpdateStateButtonTexts(ByVal iState As GUICommon.Enums.SessionStates)
        Select Case iState
            Case GUICommon.Enums.SessionStates.Idle
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case GUICommon.Enums.SessionStates.Running
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case GUICommon.Enums.SessionStates.Paused
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case GUICommon.Enums.SessionStates.Completed
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start") ' Completed has same text as Stopped
        End Select
    End Sub

    ''' <summary>
    ''' Enables the whole activity area according to the connection, then replays the current state
    ''' so every button's enabled state is recomputed from is_connection.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        picActBG.Enabled = bConnected
        SessionStateChanged(Session.State)
    End Sub

    ''' <summary>
    ''' True only between entering Paused and the next state change. Running uses it to tell a
    ''' resume from a fresh start.
    ''' </summary>
    Private IsPauseState As Boolean

    ''' <summary>
    ''' The base handler runs first for every state except Completed. For Completed it runs later,
    ''' after recording and webcams have been stopped.
    ''' </summary>
    Friend Overrides Sub SessionStateChanged(ByVal iState As GUICommon.Enums.SessionStates)
        If iState <> GUICommon.Enums.SessionStates.Completed Then MyBase.SessionStateChanged(iState)

        ' Any monitored student is dropped on every state change.
        If APPMODEL.MonitoredStudent IsNot Nothing Then APPMODEL.MonitoredStudent = Nothing

        Select Case iState
            Case GUICommon.Enums.SessionStates.Idle

                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = False
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False

                ' Back in Idle, grouping and recording options are available again when connected.
                Me.EnableActivityControls(is_connection)

                IsPauseState = False

            Case GUICommon.Enums.SessionStates.Running

                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnEndActivity.Enabled = True
                ' Pause stays available only while connected and not PauseDenied.
                btnStartActivity.Enabled = (is_connection And Not PauseDenied)
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection

                ' STM changes are sent only when connected. Free mode sets activity_record_mode to
                ' 2 and uses the free-record player lock. Otherwise the mode property is removed
                ' and the regular-activity lock is used. The screen checkbox drives
                ' CollectOtherTypes.
                If is_connection Then

                    ' Record all students

                    ' See if we're in free recording mode
                    If chkFreeRecording.Checked Then
                        ' Free recording mode
                        ' Lock player according to free record setting:
                        Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockFreeRecord, True, False)

                        ' Set recording mode
                        'if the free mode is selected set the active_record_mode property
                        Session.SetSTMProperty("activity_record_mode", 2, True, False)

                    Else
                        ' Not free recording mode
                        'if the free mode is not selected active_record_mode is removed
                        Session.RemoveSTMProperty("activity_record_mode", False)


                        ' Lock player according to regular activity setting:
                        Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity, True, False)


                    End If

                    ' See if we're recording the screen too
                    If chkRecordScreen.Checked = True Then
                        ' Record screen also
                        Session.Activity.CollectOtherTypes = True
                    Else
                        ' Don't record screen
                        Session.Activity.CollectOtherTypes = False
                    End If

                    ' Student tracks are collected when either recording option is checked. The
                    ' two checkbox handlers keep them from both being checked.
                    If chkRecordDiscussion.Checked = True Or chkFreeRecording.Checked Then
                        ' Record students
                        Session.Activity.CollectStudentTrack = True

                    Else
                        ' Do not record students
                        Session.Activity.CollectStudentTrack = False

                    End If

                    ' do not restart audio/mic on resume from pause
                    If Not IsPauseState Then
                        ' Webcams and screen flags are launched only on a fresh start. A resume
                        ' from pause skips this loop, and the webcams left running at pause keep
                        ' going.
                        For Each g As clsGroup In Me.myGroups.Values
                            LaunchVideoPairingActivity(g, chkRecordScreen.Checked)
                        Next g
                    End If

                    ' On a fresh start bSesStart is True, so OpenGroupAudios works out the
                    ' recording flag. On resume it is False and audio reopens without recording.
                    Me.OpenGroupAudios(True, Not IsPauseState)

                End If

                ' Grouping and option controls are locked for as long as the activity runs.
                Me.EnableActivityControls(False)

                IsPauseState = False

            ' Pausing closes group audio but leaves the webcams running.
            Case GUICommon.Enums.SessionStates.Paused

                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection

                If is_connection Then

                    Me.OpenGroupAudios(False, False)

                End If

                Me.EnableActivityControls(False)

                ' Marks the pause so the next Running transition is treated as a resume.
                IsPauseState = True

            Case GUICommon.Enums.SessionStates.Completed

                ' The free/lock button is usable only after completion.
                btnFreeLock.Enabled = is_connection

                ' In either recording mode, replay is offered whenever connected. Otherwise it
                ' depends on IsReplayPossible.
                If chkRecordDiscussion.Checked Then
                    ' If we're in "record discussion" mode, replay would only replay the last group.
                    ' So we'll plan to offer the normal activity replay capability even in this mode:
                    btnReplay.Enabled = is_connection
                ElseIf chkFreeRecording.Checked Then                                    ' free mode does not have rec files
                    btnReplay.Enabled = is_connection
                Else
                    ' Normal replay behavior:
                    btnReplay.Enabled = Me.IsReplayPossible()
                End If

                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start") ' is same text as Stopped
                btnEndActivity.Enabled = False

                If is_connection Then

                    Me.OpenGroupAudios(False, False)

                End If

                ' Grouping controls become available again for the next run.
                Me.EnableActivityControls(is_connection)

                IsPauseState = False

                ' Stop recording
                If chkRecordDiscussion.Checked Or chkFreeRecording.Checked Then

                    'stop recording
                    Call MySTM.PlayerStop(Session, False)

                    ' After the player is stopped, the regular-activity lock is applied. Later,
                    ' when connected, player_locked is set back to 0.
                    Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity, True, False)
                End If

                ' Stops the webcam for every group. The screen flag goes to 2 only where it was
                ' set earlier.
                For Each g As clsGroup In Me.myGroups.Values
                    EndVideoPairingActivity(g, chkRecordScreen.Checked)
                Next g

                MyBase.SessionStateChanged(iState)

                ' remove player locked property
                If is_connection Then
                    ' RecordDiscussions needs no Free
                    ' Mode during session
                    If chkFreeRecording.Checked Then
                        ' Free mode is the only case in which Running set activity_record_mode, so
                        ' it is the only case that removes it here.
                        Session.RemoveSTMProperty("activity_record_mode", False)
                    End If
                    Session.SetSTMProperty("player_locked", 0, True, False)
                End If

                ' Disable STM connection button after 5 seconds to avoid a potential INET crash.
                ' So, set a timer here and reset in an event handler:
                m_StartButtonTimer.Interval = 5000
                ' After 5000 ms the Tick handler sets the start button's enabled state from the
                ' connection flag.
                m_StartButtonTimer.Start()

        End Select

    End Sub

    ' Disable STM connection button after 5 seconds to avoid a potential INET crash:
    Private Sub OnStartButtonTimer() Handles m_StartButtonTimer.Tick
        ' Stop and wait in case we're called a second time (due to alert appearing, for example...):
        m_StartButtonTimer.Stop()
        ' The timer was stopped first, so a second Tick cannot repeat this for the same Start.
        btnStartActivity.Enabled = is_connection
    End Sub

    ''' <summary>
    ''' Starts webcam recording for one group. Any RecordScreen value left from an earlier run is
    ''' removed, and it is set to 1 only when screen recording is requested.
    ''' </summary>
    Private Sub LaunchVideoPairingActivity(ByVal g As clsGroup, ByVal bRecScreen As Boolean)

        ' Start recording videopairing
        MySTM.WebcamStart(g)

        If g.GetSTMProperty("RecordScreen") IsNot Nothing Then
            g.RemoveSTMProperty("RecordScreen", True)
        End If

        If bRecScreen Then
            g.SetSTMProperty("RecordScreen", 1, True, False)
        End If

    End Sub

    ''' <summary>
    ''' Stops the group's webcam. RecordScreen is changed to 2 only when screen stopping was asked
    ''' for and the property exists.
    ''' </summary>
    Private Sub EndVideoPairingActivity(ByVal g As clsGroup, ByVal bStopRecScreen As Boolean)

        ' Stop discussion recording
        MySTM.WebcamStop(g, Nothing)

        If bStopRecScreen Then
            If g.GetSTMProperty("RecordScreen") IsNot Nothing Then     ' Don't try to stop if we didn't start...!
                g.SetSTMProperty("RecordScreen", 2, True, False)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Builds the recording-options checkbox panel once and reuses it. With bCreate False it only
    ''' hides the panel.
    ''' </summary>
    Private Sub CreateOptionControls(ByVal bCreate As Boolean)

        Dim iLeft As Integer = 5

        If bCreate Then

            ' Running or Paused counts as an active session, and the recording options cannot
            ' change while one is active.
            Dim bSesON As Boolean = (Session.State = GUICommon.Enums.SessionStates.Running Or Session.State = GUICommon.Enums.SessionStates.Paused)

            If pnlOptionControls Is Nothing Then pnlOptionControls = New Panel

            With pnlOptionControls
                picActBG.Controls.Add(pnlOptionControls)
                .Parent = Me.picActBG
                .Location = New Point(pnlActivityOptions.Left, pnlActivityOptions.Top + 15)
                ' Takes its background from the media controls area.
                .BackColor = Me.picMediaControlsBG.BackColor
                .Size = New Size(pnlFixedGroupSize.Width, 70)
                .BorderStyle = BorderStyle.Fixed3D
                .BringToFront()
            End With


            With chkRecordDiscussion
                pnlOptionControls.Controls.Add(chkRecordDiscussion)
                .Parent = pnlOptionControls
                .Location = New Point(iLeft, 5)
                .AutoSize = True
                ' Available only when recording is enabled in the app model and no session is
                ' active.
                .Enabled = APPMODEL.RecordingEnabled And Not bSesON
            End With

            With chkFreeRecording
                pnlOptionControls.Controls.Add(chkFreeRecording)
                .Parent = pnlOptionControls
                ' Each checkbox is stacked directly under the previous one by using Top + Height.
                .Location = New Point(iLeft, chkRecordDiscussion.Top + chkRecordDiscussion.Height)
                .AutoSize = True
                .Enabled = APPMODEL.RecordingEnabled And Not bSesON
            End With

            With chkRecordScreen
                pnlOptionControls.Controls.Add(chkFreeRecording)
                .Parent = pnlOptionControls
                .Location = New Point(iLeft, chkFreeRecording.Top + chkFreeRecording.Height)
                .AutoSize = True
                ' Screen recording also requires screen recording to be available.
                .Enabled = APPMODEL.RecordingEnabled And Not bSesON And APPMODEL.ScreenRecordAvailable
            End With

        End If

        pnlOptionControls.Visible = bCreate

    End Sub

    ''' <summary>
    ''' Both panels are disabled during an active session. The group size panel also needs at least
    ''' one accepted user.
    ''' </summary>
    Private Sub EnablePanels(ByVal bEnable As Boolean)

        Dim bSesON As Boolean = (Session.State = GUICommon.Enums.SessionStates.Running Or Session.State = GUICommon.Enums.SessionStates.Paused)

        pnlActivityOptions.Enabled = bEnable And Not bSesON
        pnlFixedGroupSize.Enabled = (bEnable And (Session.Controller.GetAcceptedUsersCount > 0) And Not bSesON)

    End Sub

    ''' <summary>
    ''' A new student changes the accepted count, so the size limits are revalidated before the
    ''' controls are enabled again.
    ''' </summary>
    Friend Overrides Sub StudentJoinedSession(ByVal oStud As clsUser)
        MyBase.StudentJoinedSession(oStud)

        ValidateGroupSize()

        EnablePanels(True)
        Me.EnableActivityControls(True)

    End Sub

    ''' <summary>
    ''' bRecording is worked out only when bSesStart is True. With a file source it follows
    ''' StreamTutorMediaFile; otherwise it is True when either recording option is checked. Resume
    ''' and close calls pass False, so no recording is requested.
    ''' </summary>
    Private Sub OpenGroupAudios(ByVal bOpen As Boolean, ByVal bSesStart As Boolean)

        Dim bRecording As Boolean = False, oG As clsGroup
        If bSesStart Then

            ' New Session:

            If is_file_source Then
                bRecording = APPMODEL.StreamTutorMediaFile
            Else
                ' Record
                bRecording = chkRecordDiscussion.Checked Or chkFreeRecording.Checked
            End If

        End If

        For Each oG In Me.myGroups.Values

            ' Opens or closes audio on each group's STM session, passing both recording checkboxes
            ' along with the computed recording flag.
            MySTM.GroupAudioActivate(oG.STMSession, bOpen, chkRecordDiscussion.Checked, bRecording, False, chkFreeRecording.Checked)
        Next

    End Sub

    Public Overrides Sub PauseActivity(ByVal bPause As Boolean)
        MyBase.PauseActivity(bPause)

        ' While a pause caused by a call is in effect, both Start/Continue and End are disabled.
        If Session.State = GUICommon.Enums.SessionStates.Paused AndAlso Session.is_PausedByCall Then
            btnStartActivity.Enabled = False
            btnEndActivity.Enabled = False
        End If
    End Sub

    Public Overrides Sub PlayerLock_Changed(ByVal iLockState As Integer)

        ' A non-zero lock state shows the button pressed with the Free caption, and zero shows it
        ' raised with Lock. The button is refreshed before the base handler runs.
        If iLockState <> 0 Then
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.btnStateDown
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.btnStateUp
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If

        btnFreeLock.ButtonRefresh()

        MyBase.PlayerLock_Changed(iLockState)

    End Sub


    Friend Overrides Sub StudentSelectionStarted()

        MyBase.StudentSelectionStarted()

        ' Starting cannot happen while students are being picked.
        btnStartActivity.Enabled = False

    End Sub

    Friend Overrides Sub StudentSelectionEnded()

        MyBase.StudentSelectionEnded()

        ' Re-evaluates Start from whether any groups exist.
        Me.StartButtonEnable()

    End Sub


    Private Function IsGroupsFormed() As Boolean

        ' Warns and returns False when no group exists, except while paused. This lets Continue
        ' proceed regardless.
        If myGroups.Count = 0 And Session.State <> GUICommon.Enums.SessionStates.Paused Then
            MessageBox.Show(LOCAL.Text("ACT_DISC_CREATE_GROUPS", "There are not any groups formed, please create at least one group to continue!"), _
                            BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As Object) Handles btnStartActivity.ButtonMouseClick

        ' Running goes to Paused, and Paused goes back to Running after active calls are ended.
        ' Idle or Completed go to Running only if there are students, a ready audio source and at
        ' least one group.
        Select Case Session.State
            Case GUICommon.Enums.SessionStates.Running
                Session.State = GUICommon.Enums.SessionStates.Paused
            Case GUICommon.Enums.SessionStates.Paused
                'If there is anyone calling user from apps, end the call and match STM state with audio/video state
                EndActiveCalls()
                Session.State = GUICommon.Enums.SessionStates.Running
            Case GUICommon.Enums.SessionStates.Idle, GUICommon.Enums.SessionStates.Completed

                If Me.IsStudentsInSession Then
                    If Me.IsAudioSourceReady() Then

                        If IsGroupsFormed() Then

                            Session.State = GUICommon.Enums.SessionStates.Running
                            ' Right after the state change, player_locked is set to 0 and the
                            ' start button is disabled with its Start caption reset.
                            Session.SetSTMProperty("player_locked", 0, True, False)
                            'Remove locks and set state to false
                            Me.btnStartActivity.Enabled = False
                            btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                        End If

                    End If

                End If

        End Select

    End Sub

    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As Object) Handles btnEndActivity.ButtonMouseClick

        ' Sets the state to Completed, the state that SessionStateChanged handles by stopping
        ' recordings and webcams.
        Session.State = GUICommon.Enums.SessionStates.Completed

    End Sub

    Private Sub btnRandom_ButtonMouseClick(ByVal sender As Object) Handles btnRandom.ButtonMouseClick

        Dim oStuds As New SortedList(Of String, clsUser)
        ' Seeds Rnd, which MakeGroups uses to pick students, then dissolves existing groups before
        ' regrouping all accepted users.
        Randomize()
        Me.RemoveAllSTMGroups()

        oStuds = Session.Controller.GetAcceptedUsers
        Me.MakeGroups(True, oStuds)

        Me.EnablePanels(True)
        btnRandom.Focus()

        Me.StartButtonEnable()

    End Sub

    Private Sub btnFixed_ButtonMouseClick(ByVal sender As Object) Handles btnFixed.ButtonMouseClick

        Dim oStuds As New SortedList(Of String, clsUser)
        Me.RemoveAllSTMGroups()

        ' Fixed grouping takes users in fixed order from the connected set, not from the accepted
        ' set used by Random.
        oStuds = Session.Controller.GetConnectedUsersInFixedOrder
        Me.MakeGroups(False, oStuds)

        Me.EnablePanels(True)
        btnFixed.Focus()

        Me.StartButtonEnable()

    End Sub

    Private Sub btnSelect_ButtonMouseClick(ByVal sender As Object) Handles btnSelect.ButtonMouseClick

        ' The pressed state means selection mode is being entered: the other grouping buttons and
        ' Start are disabled, the selecting cursor is loaded from this type's resources, and an
        ' empty current group is prepared.
        If btnSelect.ButtonState = CmdButton.CmdButton.ButtonStateType.btnStateDown Then

            btnFixed.Enabled = False
            btnFixed.ButtonState = CmdButton.CmdButton.ButtonStateType.btnStateUp
            btnSelect.Enabled = True
            btnSelect.ButtonState = CmdButton.CmdButton.ButtonStateType.btnStateDown
            btnRandom.Enabled = False
            btnRandom.ButtonState = CmdButton.CmdButton.ButtonStateType.btnStateUp
            btnStartActivity.Enabled = False
            btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_DONE", "Done")

            Session.StudentSelectionState = BrandPridelio.TutorCommon.StudSelectionState.IN_PROGRESS
            APPVIEW.Cursor = New Cursor(Me.GetType, "Selecting.cur")

            ' Create new group if everything is ok:

            m_oCurrentGroup = New clsGroup
            ' A new group ID comes from the controller, with an empty label list.
            With m_oCurrentGroup
                .ID = APPMODEL.Controller.GetNextGroupID.ToString
                .Labels = New SortedList
            End With

        Else

            ' Set general behavior:

            Me.EnableActivityControls(True)
            ' Finishing selection re-enables grouping and Start and restores the Select caption
            ' and the default cursor.
            Me.EnablePanels(True)
            Me.StartButtonEnable()

            btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_SELECT", "Select")

            Session.StudentSelectionState = BrandPridelio.TutorCommon.StudSelectionState.NOT_SELECTING
            APPVIEW.Cursor = Cursors.Default

            ' Students in the unfinished current group lose their membership. That group was never
            ' passed to CreateGroup, so it is simply dropped.
            For Each oS As clsUser In m_oCurrentGroup.Users.Values
                oS.Group = Nothing
            Next

            m_oCurrentGroup = Nothing

        End If

        ' HilightGroup ignores Nothing. After finishing, the current group has been cleared, so
        ' this call changes nothing.
        Me.HilightGroup(m_oCurrentGroup, False)
        btnSelect.Focus()

    End Sub

    Private Sub StartButtonEnable()

        ' Start requires at least one group and a connection.
        If myGroups.Count > 0 Then
            btnStartActivity.Enabled = is_connection
        Else
            btnStartActivity.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Splits sesStuds into Count \ size groups, and the last group takes every student left over.
    ''' For example, 7 students with size 3 give 2 groups of 3 and 4. For 4 students with size 5,
    ''' the count is raised from 0 to 1. An empty list forms no groups.
    ''' </summary>
    Private Sub MakeGroups(ByVal bRandom As Boolean, ByVal sesStuds As SortedList(Of String, clsUser))

        Dim oG As clsGroup = Nothing
        Me.ValidateGroupSize()
        Dim iGroupSize As Integer = CInt(Val(txtGroupSize.Text))
        Dim iRandom As Integer
        ' Integer division drops the remainder; the last-group branch absorbs it.
        Dim iGroupCount As Integer = CInt(sesStuds.Count \ iGroupSize)
        If iGroupCount = 0 And sesStuds.Count > 0 Then iGroupCount = 1 '  e. g. 4 students, grs=5-> 1 group

        Dim i As Integer, j As Integer, s As Integer

        For i = 1 To iGroupCount

            oG = New clsGroup
            With oG

                s = APPMODEL.Controller.GetNextGroupID
                .ID = s.ToString
                .Labels = New SortedList

            End With

            ' The last group takes every remaining student, then the passed list is emptied.
            If i = iGroupCount Then

                For Each oS As clsUser In sesStuds.Values
                    AddStudentToNextFreeGroup(oS, oG)
                Next
                sesStuds.Clear()

            Else

                'For each student
                For j = 1 To iGroupSize

                    ' Stops early if students run out before the group is full.
                    If sesStuds.Count = 0 Then Exit For

                    If bRandom Then
                        ' Rnd is in [0,1), and CInt rounds, so the index covers 0 to Count-1. For
                        ' example, with 5 students 4*Rnd rounds to 0 through 4. The student is
                        ' then removed by ID string, which must match the list key.
                        iRandom = CInt(((sesStuds.Count - 1) * Rnd()))
                        Dim s1 As clsUser = sesStuds.Values(iRandom)
                        Me.AddStudentToNextFreeGroup(s1, oG)
                        sesStuds.Remove(s1.ID.ToString(CultureInfo.InvariantCulture))
                    Else
                        ' Fixed mode always takes the first remaining entry in key order.
                        Dim s1 As clsUser = sesStuds.Values(0)
                        Me.AddStudentToNextFreeGroup(s1, oG)
                        sesStuds.Remove(sesStuds.Keys(0))
                    End If

                Next j

            End If

            ' Each group is registered and given an STM session, and its members are shown
            ' unhighlighted.
            Me.CreateGroup(oG)
            Me.HilightGroup(oG, False)

        Next i

        ' A single resulting group becomes the current group, which SelectedStudentChanged then
        ' compares against.
        If iGroupCount = 1 AndAlso Not oG Is Nothing Then
            m_oCurrentGroup = oG
        End If

    End Sub
    
    ''' <summary>
    ''' Adds a student once, keyed by the invariant ID string. The group's first member advances the
    ''' label counter and later members reuse the number. For example, with the counter at 0, the
    ''' first group is labelled Group + Session.Label + 1 for all its members, and the next group
    ''' uses 2.
    ''' </summary>
    Private Sub AddStudentToNextFreeGroup(ByVal oStud As clsUser, ByVal oGroup As clsGroup)

        If Not oGroup.Users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture)) Then

            If oGroup.Labels.Count = 0 Then
                ' Labels are keyed by the raw ID, whereas Users are keyed by its string form.
                oGroup.Labels.Add(oStud.ID, LOCAL.Text("MEDIASOURCE_GROUP", "Group") & " " & Session.Label & Me.GetNextGroupLabel)
            Else
                oGroup.Labels.Add(oStud.ID, LOCAL.Text("MEDIASOURCE_GROUP", "Group") & " " & Session.Label & Me.GetCurrentGroupLabel)
            End If

            oGroup.Users.Add(oStud.ID.ToString(CultureInfo.InvariantCulture), oStud)

        End If

    End Sub

    Private Function GetNextGroupLabel() As String

        ' Advances the counter and returns the new value as text.
        m_iGroupLabelCounter += 1
        Return Me.GetCurrentGroupLabel

    End Function

    Private Function GetCurrentGroupLabel() As String
        Return m_iGroupLabelCounter.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Grouping buttons are forced off when no users are accepted, and their icons switch between
    ''' enabled and disabled sets. The recording checkboxes also require recording to be enabled and
    ''' no active session.
    ''' </summary>
    Private Sub EnableActivityControls(ByVal bEnable As Boolean)

        Dim bSesON As Boolean = (Session.State = GUICommon.Enums.SessionStates.Running Or Session.State = GUICommon.Enums.SessionStates.Paused)
        bEnable = bEnable And Session.Controller.GetAcceptedUsersCount > 0
        btnFixed.Enabled = bEnable
        btnSelect.Enabled = bEnable
        btnRandom.Enabled = bEnable
        If bEnable Then
            btnRandom.ButtonIconIndex = 86
            btnFixed.ButtonIconIndex = 85
        Else
            btnRandom.ButtonIconIndex = 94
            btnFixed.ButtonIconIndex = 93
        End If

        ' The icon index changed, so the buttons are redrawn.
        btnRandom.ButtonRefresh()
        btnFixed.ButtonRefresh()

        ' Activity Options enabling
        chkRecordDiscussion.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bSesON
        chkFreeRecording.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bSesON
        chkRecordScreen.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bSesON And APPMODEL.ScreenRecordAvailable

    End Sub

    ''' <summary>
    ''' Toggles a clicked student during manual selection. A member of the current group is taken
    ''' out of it. A member of any other group dissolves that whole group. An unassigned student
    ''' joins the current group.
    ''' </summary>
    Friend Overrides Sub SelectedStudentChanged(ByVal oStud As clsUser)

        If oStud.Group IsNot Nothing Then

            If oStud.Group.ID = m_oCurrentGroup.ID Then
                If m_oCurrentGroup.Users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture)) Then ' else are from other session
                    m_oCurrentGroup.Users.Remove(oStud.ID.ToString(CultureInfo.InvariantCulture))
                    m_oCurrentGroup.Labels.Remove(oStud.ID)
                    oStud.Group = Nothing
                End If
            Else
                RemoveSTMGroup(oStud.Group)
            End If

        Else

            AddStudentToNextFreeGroup(oStud, m_oCurrentGroup)

            ' Membership is recorded on the student here, so a second click on the same student
            ' takes the removal path.
            oStud.Group = m_oCurrentGroup           ' Set the student membership to the group now.

            Me.ValidateGroupSize()
            Dim iGroupSize As Integer = CInt(Val(txtGroupSize.Text))
            ' The group is complete only when its size equals the chosen size exactly. With size
            ' 3, the third added student creates the group and opens a fresh current group;
            ' smaller groups stay highlighted red.
            If m_oCurrentGroup.Users.Count = iGroupSize Then

                Me.CreateGroup(m_oCurrentGroup)
                Me.HilightGroup(m_oCurrentGroup, False)

                m_oCurrentGroup = New clsGroup
                With m_oCurrentGroup
                    .ID = APPMODEL.Controller.GetNextGroupID.ToString
                    .Labels = New SortedList
                End With
                btnSelect.Focus()

            Else
                Me.HilightGroup(m_oCurrentGroup, True)
            End If
        End If
    End Sub

    Private Sub ValidateGroupSize()

        ' Clamps the size text to between 2 and the accepted count and sets the track bar maximum.
        ' For example, with 1 user the text becomes 2 and the maximum 2. With 6 users, a text of 9
        ' becomes 6.
        Dim l As Integer = Session.Controller.GetAcceptedUsers.Count
        Dim i As Integer = CInt(Val(txtGroupSize.Text.Trim))

        If l <= 2 Then

            txtGroupSize.Text = 2.ToString
            tbGroupSize.Maximum = 2

        Else

            tbGroupSize.Maximum = l

            If i > l Then
                txtGroupSize.Text = l.ToString
            Else
                ' Writing the text raises TextChanged, which clamps values below 2 up to 2 through
                ' UpdateGroupSizeInfo.
                txtGroupSize.Text = i.ToString
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clamps a requested size to between 2 and the accepted count, treating 2 or fewer users as 2,
    ''' and writes it to both controls. For example, 0 gives 2, and 8 with 5 users gives 5.
    ''' </summary>
    Private Sub UpdateGroupSizeInfo(ByVal Value As Integer)

        ' bugfixing in case of two or less students
        Dim v As Integer
        If Value < 2 Then
            v = 2
        Else
            Dim cnt As Integer
            cnt = Session.Controller.GetAcceptedUsers.Count
            If cnt <= 2 Then
                v = 2
            ElseIf Value > cnt Then
                v = cnt
            Else
                v = Value
            End If
        End If

        txtGroupSize.Text = v.ToString
        tbGroupSize.Value = v

    End Sub

    ''' <summary>
    ''' STMSession is not set here. The remove methods treat a Nothing STMSession as not yet created
    ''' and set DeleteWhenCreated instead.
    ''' </summary>
    Private Sub CreateGroup(ByVal oGroup As clsGroup)

        APPLOG.WriteLine("<- CreateGroup               ID: " + oGroup.ID.ToString(CultureInfo.InvariantCulture))

        ' Save group in common list:
        If Not APPMODEL.Groups.ContainsKey(oGroup.ID.ToString(CultureInfo.InvariantCulture)) Then
            APPMODEL.Groups.Add(oGroup.ID.ToString(CultureInfo.InvariantCulture), oGroup)
        End If
        ' Save group in own list:
        If Not myGroups.ContainsKey(oGroup.ID.ToString(CultureInfo.InvariantCulture)) Then
            myGroups.Add(oGroup.ID.ToString(CultureInfo.InvariantCulture), oGroup)
        End If
        ' Create discussions can not be with more than 1 student -> STM only
        MySTM.Statemanager.CommonOperations.CreateSession(MySTM.Classroom, oGroup.ID.ToString(CultureInfo.InvariantCulture), STM.Enums.SessionType.DEFAULT_DISCUSSION_TYPE)

    End Sub

    Private Sub RemoveSTMGroup(ByVal oGroup As clsGroup)

        ' Remove all students from the group
        Me.RemoveAllStudentsFromSTMGroup(oGroup)
        oGroup.Users.Clear()

        If oGroup.STMSession IsNot Nothing Then

            ' Already exist in STM
            APPLOG.WriteLine("<- Remove group              ID: " + oGroup.ID.ToString(CultureInfo.InvariantCulture))
            MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, oGroup.STMSession)

        Else

            ' Not created yet
            APPLOG.WriteLine("Remove group failed              ID: " + oGroup.ID.ToString(CultureInfo.InvariantCulture) + "  Group is not created yet -> Remove when created")
            oGroup.DeleteWhenCreated = True
        End If

        ' The group is dropped from this view's list whether it was deleted in STM or only marked.
        myGroups.Remove(oGroup.ID.ToString(CultureInfo.InvariantCulture))

    End Sub

    Private Sub RemoveAllSTMGroups()

        ' Transfer all students back to the common teaching area
        For Each oG As clsGroup In myGroups.Values
            Me.RemoveAllStudentsFromSTMGroup(oG)
        Next

        For Each oG As clsGroup In myGroups.Values
            If oG.STMSession IsNot Nothing Then
                ' The STM state manager may be gone, for example during Dispose, in which case no
                ' delete is sent.
                If MySTM.Statemanager IsNot Nothing Then
                    APPLOG.WriteLine("<- Remove group              ID: " + oG.ID.ToString(CultureInfo.InvariantCulture))
                    MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, oG.STMSession)
                End If
            Else
                APPLOG.WriteLine("Remove group failed              ID: " + oG.ID.ToString(CultureInfo.InvariantCulture) + "  Group is not created yet -> Remove when created")
                oG.DeleteWhenCreated = True
            End If
        Next
        myGroups.Clear()
        ' Label numbering restarts at 1 for the next grouping.
        m_iGroupLabelCounter = 0

    End Sub


    ''' <summary>
    ''' Colors the position and name labels of every member red when highlighted and black
    ''' otherwise.
    ''' </summary>
    Public Shared Sub HilightGroup(ByVal oGroup As clsGroup, ByVal bHilight As Boolean)

        If oGroup IsNot Nothing Then
            For Each oS As clsUser In oGroup.Users.Values
                If bHilight Then
                    oS.View.lblPairPos.ForeColor = Color.Red
                    oS.View.lblPairName.ForeColor = Color.Red
                Else
                    oS.View.lblPairPos.ForeColor = Color.Black
                    oS.View.lblPairName.ForeColor = Color.Black
                End If
            Next
        End If

    End Sub

    Private Shared Sub RemoveAllStudentsFromSTMGroup(ByVal oGroup As clsGroup)

        For Each oS As clsUser In oGroup.Users.Values
            ' Extracted method for reuse:
            If APPMODEL.MonitoredStudent Is oS Then APPMODEL.MonitoredStudent = Nothing
            Call RemoveStudentFromSTMGroup(oS, oGroup)
            ' Membership is cleared whether or not the STM removal succeeded.
            oS.Group = Nothing
        Next

    End Sub

    Private Shared Function RemoveStudentFromSTMGroup(ByVal oUser As clsUser, ByVal oGroup As clsGroup) As Boolean


        ' Returns False without sending anything unless the group's session, the user's STM user
        ' and the state manager all exist.
        If oGroup.STMSession IsNot Nothing AndAlso Not oUser.STMUser Is Nothing AndAlso MySTM.Statemanager IsNot Nothing Then

            APPLOG.WriteLine("<- RemoveStudentFromSTMGroup ID: " + oUser.ID.ToString(CultureInfo.InvariantCulture) + "  Group: " + oGroup.ID.ToString(CultureInfo.InvariantCulture))
            Return MySTM.Statemanager.CommonOperations.RemoveUserFromSession(MySTM.Classroom, oGroup.STMSession, oUser.STMUser)

        End If

    End Function

    Private Sub tbGroupSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGroupSize.ValueChanged
        UpdateGroupSizeInfo(tbGroupSize.Value)
    End Sub

    Private Sub txtGroupSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGroupSize.TextChanged
        ' Val reads a leading number and gives 0 for non-numeric text, which UpdateGroupSizeInfo
        ' raises to 2.
        Me.UpdateGroupSizeInfo(CInt(Val(txtGroupSize.Text.Trim)))
    End Sub

    Private Sub chkFreeRecording_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFreeRecording.CheckedChanged
        ' The two recording modes exclude each other: checking one unchecks the other, while
        ' unchecking leaves the other alone.
        If chkFreeRecording.Checked Then chkRecordDiscussion.Checked = False
    End Sub

    Private Sub chkRecordDiscussion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRecordDiscussion.CheckedChanged
        If chkRecordDiscussion.Checked Then chkFreeRecording.Checked = False
    End Sub

End Class
