' Lets the tutor split the session's students into discussion groups, registers a state-manager
' group session for each group, and drives the activity through start, pause, continue and stop.
' Initialize builds and lays out the controls. The grouping controls (all students, fixed order,
' random, hand selection) first tear down existing groups with RemoveAllSTMGroups and then build
' new ones through MakeGroups or SelectedStudentChanged, which both end in CreateGroup. The start
' and end handlers only set Session.State, and SessionStateChanged then sets the "player_locked"
' property, opens or closes group audio over myGroups and, after recording, shows the file
' collection window. The shared state is myGroups, the group being filled (m_oCurrentGroup), the
' label counter and m_bContinue, while txtGroupSize holds the group size that ValidateGroupSize
' and UpdateGroupSizeInfo keep between 2 and the student count.
Option Strict On

Imports System.Globalization
Imports BrandPridelio
Imports GUICommon
Imports CmdButton

Public Class clsDiscussionActivityView
    Inherits clsActivityView

#Region " Controls "

''' <summary>
''' Semi-toggle lock button. Its down state means the player is locked and shows "Free"; a click
''' flips the "player_locked" session property in FreeLock_ButtonMouseClick.
''' </summary>
Private WithEvents btnFreeLock As New CmdButton.CmdButton
''' <summary>
''' Restarts playback for the session; it is enabled only in the Stopped branch of
''' SessionStateChanged.
''' </summary>
Private WithEvents btnReplay As New CmdButton.CmdButton
''' <summary>
''' btnFixed, btnSelect and btnRandom are the three grouping methods; each of them rebuilds or
''' extends the group set held in myGroups.
''' </summary>
Private WithEvents btnFixed As New CmdButton.CmdButton
Private WithEvents btnSelect As New CmdButton.CmdButton
Private WithEvents btnRandom As New CmdButton.CmdButton
''' <summary>
''' Expands or collapses pnlFixedGroupSize so that the clear-groups and orphan check boxes are shown
''' or hidden; see UpdateGroupSizeOptionsPanel.
''' </summary>
Private WithEvents btnGroupOptions As New CmdButton.CmdButton
''' <summary>
''' The text of this box is the group size that MakeGroups and SelectedStudentChanged read through
''' Val. It is mirrored with tbGroupSize in both directions.
''' </summary>
Private WithEvents txtGroupSize As New TextBox
''' <summary>
''' Created new each time ShowCollectWindow runs, shown modally and disposed there, so it holds a
''' live form only while that dialog is open.
''' </summary>
Private WithEvents fCollectFiles As frmFileCollect
''' <summary>
''' Holds the group-size and grouping-method controls. It is visible only while "Fixed group size"
''' is chosen.
''' </summary>
Private pnlFixedGroupSize As New Panel
Private pnlActivityOptions As New Panel
''' <summary>
''' Created on demand in CreateOptionControls, which is why other methods check it for Nothing.
''' </summary>
Private pnlOptionControls As Panel
Private WithEvents rbAllStuds As New RadioButton
Private WithEvents rbFixedGroupSize As New RadioButton
''' <summary>
''' The range runs from 2 up to the accepted-user count. ValidateGroupSize moves Maximum as students
''' join.
''' </summary>
Private WithEvents tbGroupSize As New TrackBar
Private chkClearGroups As New CheckBox
Private chkGroupOrphans As New CheckBox
Private chkAllowFileArea As New CheckBox
''' <summary>
''' chkRecordDiscussion and chkFreeRecording exclude each other through their CheckedChanged
''' handlers. Either one makes the Stopped state stop the player and open the collect window.
''' </summary>
Private WithEvents chkRecordDiscussion As New CheckBox
Private WithEvents chkFreeRecording As New CheckBox
Private WithEvents ttip As New ToolTip
Private lblGroupSize As New Label

#End Region

    ''' <summary>
    ''' Numeric suffix for group labels. RemoveAllSTMGroups resets it to 0, so numbering restarts at
    ''' 1 after every regrouping.
    ''' </summary>
    Private m_iGroupLabelCounter As Integer
    ''' <summary>
    ''' The group being filled by hand selection, or by students who join while "All students" is
    ''' chosen. It is not registered in myGroups until CreateGroup runs on it. Several branches set
    ''' it to Nothing.
    ''' </summary>
    Private m_oCurrentGroup As clsGroup
    ''' <summary>
    ''' The groups created by this view, keyed by their ID string. Because the keys are strings, the
    ''' list orders "10" before "2". OpenGroupAudios, ShowCollectWindow and RemoveAllSTMGroups
    ''' iterate it.
    ''' </summary>
    Private myGroups As New SortedList
    ''' <summary>
    ''' Set to True only when the Pause state is entered and reset in every other state branch. It
    ''' lets the InSession branch tell a continue from a fresh start.
    ''' </summary>
    Private m_bContinue As Boolean

#Region " Controls Initialization "

    ''' <summary>
    ''' Places the controls in two stacks. The control buttons are stacked upward from the bottom of
    ''' picActBG (replay, then lock, then start/end), and the grouping controls run downward from
    ''' ActivityAreaTop. Each block positions itself from a control placed earlier, so reordering
    ''' the blocks changes the layout.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()

        With btnReplay
            Me.picActBG.Controls.Add(btnReplay)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            ' Centers the button horizontally, 30 pixels above the bottom edge. For example, a
            ' parent 300 wide and a button 75 wide give (300-75)/2 = 112.5, which CInt rounds to
            ' even, giving 112.
            .Location = New Point(CInt((.Parent.Width - .Width) / 2), picActBG.Height - .Height - 30)
            .Visible = True
            .Enabled = False
        End With

        With btnFreeLock
            Me.picActBG.Controls.Add(btnFreeLock)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.SemiToggleButton
            .Location = New Point(21, btnReplay.Top - .Height - 5)
            .Visible = True
            .Enabled = False
        End With

        With Me.btnStartActivity
            Me.picActBG.Controls.Add(Me.btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonWithImage
            .Location = New Point(Me.btnFreeLock.Left, Me.btnFreeLock.Top - .Height - 5)
            .Visible = True
            ' Starting is possible only while connected. SessionStateChanged later resets this per
            ' state.
            .Enabled = APPMODEL.Connected
            .Cursor = Cursors.Default
        End With

        With Me.btnEndActivity
            Me.picActBG.Controls.Add(Me.btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonWithImage
            ' The -1 makes End overlap Start by one pixel so that the two buttons share a border
            ' line. The same chaining is used for btnRandom and btnSelect.
            .Location = New Point(Me.btnStartActivity.Left + Me.btnStartActivity.Width - 1, Me.btnStartActivity.Top)
            .Visible = True
            .Enabled = False
            .Cursor = Cursors.Default
        End With

        With lblGroupSize
            Me.picActBG.Controls.Add(lblGroupSize)
            .Parent = picActBG
            .Location = New Point(LabelLeft, ActivityAreaTop)
            .Width = .Parent.Width - .Left
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        With Me.rbAllStuds
            Me.picActBG.Controls.Add(Me.rbAllStuds)
            .Parent = picActBG
            .Location = New Point(lblGroupSize.Left, lblGroupSize.Top + lblGroupSize.Height)
            .Size = New System.Drawing.Size(lblGroupSize.Width, 18)
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft
            ' The "All students" option makes sense only when at least one student has been
            ' accepted.
            .Enabled = (Session.Controller.GetAcceptedUsersCount > 0)
            .Cursor = Cursors.Default
        End With

        With Me.rbFixedGroupSize
            Me.picActBG.Controls.Add(Me.rbFixedGroupSize)
            .Parent = picActBG
            .Location = New Point(rbAllStuds.Left, rbAllStuds.Top + rbAllStuds.Height)
            .Size = rbAllStuds.Size
            .BackColor = Color.Transparent
            .TextAlign = rbAllStuds.TextAlign
            .Enabled = False
            .Cursor = Cursors.Default
        End With

        With Me.pnlFixedGroupSize
            Me.picActBG.Controls.Add(Me.pnlFixedGroupSize)
            .Parent = picActBG
            .Location = New Point(0, rbFixedGroupSize.Top + rbFixedGroupSize.Height + 5)
            .BackColor = BRAND.APPBG_COLOR
            .Width = .Parent.Width - .Left
            .BorderStyle = BorderStyle.Fixed3D
            .Visible = False
            .Cursor = Cursors.Default
        End With

        With Me.tbGroupSize
            Me.pnlFixedGroupSize.Controls.Add(Me.tbGroupSize)
            .Parent = Me.pnlFixedGroupSize
            .AutoSize = False
            .Location = New Point(LabelLeft, 5)
            .Width = 120
            .Height = 24
            .BackColor = BRAND.APPBG_COLOR
            .TickStyle = TickStyle.None
            Dim iTemp As Integer = Session.Controller.GetAcceptedUsersCount
            ' Keeps Maximum at 2 or more so the range never falls below Minimum. For example, 1
            ' accepted user gives 2 and 7 users give 7. IIf returns Object, so CInt is needed
            ' under Option Strict.
            .Maximum = CInt(IIf(iTemp < 2, 2, iTemp))
            .Minimum = 2
            .LargeChange = 1
            .SmallChange = 1
            .Cursor = Cursors.Default
        End With

        With Me.txtGroupSize
            Me.pnlFixedGroupSize.Controls.Add(Me.txtGroupSize)
            .Parent = Me.pnlFixedGroupSize
            ' Raising Minimum to 2 pulls the trackbar Value up to 2, so the box starts at "2".
            ' This assignment also raises TextChanged, which goes through UpdateGroupSizeInfo.
            .Text = tbGroupSize.Value.ToString
            .BorderStyle = BorderStyle.Fixed3D
            .Width = 30
            .Height = tbGroupSize.Height
            .TextAlign = HorizontalAlignment.Center
            .Location = New Point(tbGroupSize.Left + tbGroupSize.Width + 5, tbGroupSize.Top + 3)
            .Cursor = Cursors.Default
        End With

        With Me.btnFixed
            Me.pnlFixedGroupSize.Controls.Add(Me.btnFixed)
            .Parent = Me.pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 85
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonBorderLeft = True
            .ButtonText = ""
            .Top = txtGroupSize.Top + txtGroupSize.Height
            .Left = LabelLeft
            ' This Location assignment decides the final position; the earlier Top and Left values
            ' are overwritten.
            .Location = New Point(tbGroupSize.Left, tbGroupSize.Top + tbGroupSize.Height + 10)
            .Cursor = Cursors.Default
        End With

        With Me.btnRandom
            Me.pnlFixedGroupSize.Controls.Add(Me.btnRandom)
            .Parent = Me.pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 86
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonBorderLeft = True
            .ButtonText = ""
            .Location = New Point(Me.btnFixed.Left + Me.btnFixed.Width - 1, Me.btnFixed.Top)
            .Cursor = Cursors.Default
        End With

        With Me.btnSelect
            Me.pnlFixedGroupSize.Controls.Add(Me.btnSelect)
            .Parent = Me.pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.SemiToggleButton
            .Location = New Point(Me.btnRandom.Left + Me.btnRandom.Width - 1, Me.btnRandom.Top)
            .Cursor = Cursors.Default
        End With

        With Me.btnGroupOptions
            Me.pnlFixedGroupSize.Controls.Add(Me.btnGroupOptions)
            .Parent = Me.pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 19
            .ButtonBorderLeft = True
            .ButtonBorderRight = True
            .ButtonText = ""
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.SemiToggleButton
            .Location = New Point(Me.btnSelect.Left + Me.btnSelect.Width + 10, Me.btnSelect.Top)
            .Cursor = Cursors.Default
        End With

        With Me.chkClearGroups
            Me.pnlFixedGroupSize.Controls.Add(Me.chkClearGroups)
            .Parent = Me.pnlFixedGroupSize
            .Location = New Point(Me.btnFixed.Left, Me.btnFixed.Bottom + 5)
            .AutoSize = True
            .Checked = False
            .Cursor = Cursors.Default
        End With

        With Me.chkGroupOrphans
            Me.pnlFixedGroupSize.Controls.Add(Me.chkGroupOrphans)
            .Parent = Me.pnlFixedGroupSize
            .Location = New Point(Me.chkClearGroups.Left, Me.chkClearGroups.Bottom)
            .AutoSize = True
            .Checked = True
            .Cursor = Cursors.Default
        End With

        ' Runs synchronously here because pnlActivityOptions, just below, is placed from
        ' pnlFixedGroupSize.Bottom, so the panel height has to be final first.
        UpdateGroupSizeOptionsPanel(async:=False)

        With Me.pnlActivityOptions
            Me.picActBG.Controls.Add(Me.pnlActivityOptions)
            .Parent = picActBG
            .Location = New Point(Me.pnlFixedGroupSize.Left, Me.pnlFixedGroupSize.Bottom + 20)
            .BackColor = Color.Transparent
            .Size = New System.Drawing.Size(Me.pnlFixedGroupSize.Width, 20)
            .Enabled = False
            .Cursor = Cursors.Default
        End With

        ' Must come after the pnlActivityOptions block, because the option panel is placed under
        ' that panel.
        CreateOptionControls(True)

        ' Assigns all visible texts and tooltips. Until this call, the controls created above
        ' carry no text.
        Me.CultureChanged()
    End Sub

#End Region

#Region " Initialize Common Controls "

    ''' <summary>
    ''' Runs the class-level cleanup first, then the base disposal, and then suppresses
    ''' finalization.
    ''' </summary>
    Public Overrides Sub Dispose()
        Dispose(True)    ' Dispose of Unmanaged and Managed Resources
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Group sessions are deleted in the state manager before any control is disposed.
    ''' pnlOptionControls is checked because it exists only after CreateOptionControls has run.
    ''' </summary>
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            RemoveAllSTMGroups()

            btnEndActivity.Dispose()
            btnStartActivity.Dispose()
            btnFreeLock.Dispose()
            btnReplay.Dispose()
            btnFixed.Dispose()
            btnSelect.Dispose()
            btnRandom.Dispose()
            btnGroupOptions.Dispose()
            txtGroupSize.Dispose()
            chkClearGroups.Dispose()
            chkGroupOrphans.Dispose()
            chkRecordDiscussion.Dispose()
            chkFreeRecording.Dispose()
            chkAllowFileArea.Dispose()
            lblGroupSize.Dispose()
            pnlFixedGroupSize.Dispose()
            pnlActivityOptions.Dispose()

            If Not pnlOptionControls Is Nothing Then
                pnlOptionControls.Dispose()
            End If
        End If
    End Sub

#End Region

#Region " Localize "

    ''' <summary>
    ''' Re-applies every localized text. The lock button label and the options tooltip are chosen
    ''' from the button's current state so that a culture change does not flip what they show.
    ''' </summary>
    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()

        UpdateStateButtonTexts(Session.State)

        If Me.btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.StateDown Then
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If

        btnReplay.ButtonText = LOCAL.Text("ACT_BTN_REPLAY", "Replay")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")

        rbAllStuds.Text = LOCAL.Text("ACT_RTABLE_RB_ALL_STUDS", "All students in session")
        rbFixedGroupSize.Text = LOCAL.Text("ACT_RTABLE_RB_FIXED", "Fixed group size")
        lblGroupSize.Text = LOCAL.Text("ACT_RTABLE_GROUP_SIZE", "Select group size")

        btnFixed.ButtonText = ""
        ' Each tooltip is built from two localized lines joined by a newline.
        btnFixed.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_FIXED_1", "Grouping method fixed") + ControlChars.NewLine + LOCAL.Text("ACT_DISC_TTIP_FIXED_2", "Selects students to groups by students position numbers")
        btnRandom.ButtonText = ""
        btnRandom.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_RANDOM_1", "Grouping method random") + ControlChars.NewLine + LOCAL.Text("ACT_DISC_TTIP_RANDOM_2", "Selects students to groups randomly")
        btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_SELECT", "Select")
        btnSelect.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_FREE_1", "Grouping method free selection") + ControlChars.NewLine + LOCAL.Text("ACT_DISC_TTIP_FREE_2", "Students will be selected to groups by Tutor")

        If btnGroupOptions.ButtonState = CmdButton.CmdButton.ButtonStateType.StateDown Then
            btnGroupOptions.ButtonToolTip = LOCAL.Text("ACT_RTABLE_TTIP_CLOSE_OPTIONS", "Close options")
        Else
            btnGroupOptions.ButtonToolTip = LOCAL.Text("ACT_RTABLE_TTIP_VIEW_GO", "View grouping options")
        End If

        ttip.SetToolTip(txtGroupSize, LOCAL.Text("ACT_DISC_TTIP_EDITSIZE", "Edit group size"))

        chkClearGroups.Text = LOCAL.Text("ACT_DISC_CHK_CLEAR", "Clear existing groups")
        chkGroupOrphans.Text = LOCAL.Text("ACT_DISC_CHK_GROUP", "Group orphans automatically")

        chkRecordDiscussion.Text = LOCAL.Text("ACT_DISC_RECDISCUSSION", "Record discussions")
        chkFreeRecording.Text = LOCAL.Text("ACT_FREEMODE", "Free mode student recording")
        chkAllowFileArea.Text = LOCAL.Text("ACT_DISC_LOCK_FILEAREA", "Allow file area")
    End Sub

#End Region

#Region " Connection "

    ''' <summary>
    ''' Disables the whole activity area while offline and then re-runs the state handling so that
    ''' each button's enabling matches the current state again.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        picActBG.Enabled = bConnected

        SessionStateChanged(Session.State)
    End Sub

#End Region

#Region " Session State changed "

    ''' <summary>
    ''' Any nonzero lock state shows the button pressed with "Free", meaning a click would unlock;
    ''' zero shows it released with "Lock". ButtonRefresh redraws it with the new state and text.
    ''' </summary>
    Public Overrides Sub PlayerLock_Changed(ByVal iLockState As Integer)
        If iLockState <> 0 Then
            Me.btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.StateDown
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            Me.btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.StateUp
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        Me.btnFreeLock.ButtonRefresh()

        MyBase.PlayerLock_Changed(iLockState)
    End Sub

    ''' <summary>
    ''' Sets buttons, player lock, group audio and grouping controls for each session state. The
    ''' start handler and the end handler reach these states by assigning Session.State.
    ''' </summary>
    Friend Overrides Sub SessionStateChanged(ByVal iState As Enums.SessionStates)
        MyBase.SessionStateChanged(iState)

        ' Any state change ends the monitoring of a student.
        If Not APPMODEL.MonitoredStudent Is Nothing Then APPMODEL.MonitoredStudent = Nothing

        Select Case iState
            Case Enums.SessionStates.Unknown
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False

                ' Unknown behaves like Stopped, but without replay, collection or unlocking.
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False

                EnableActivityControls(is_connection)
                m_bContinue = False

            Case Enums.SessionStates.InSession
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False

                btnEndActivity.Enabled = True
                ' Pausing can be refused through PauseDenied even while connected.
                btnStartActivity.Enabled = is_connection And Not PauseDenied
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection

                If is_connection Then

                    ' free recording
                    If Me.chkFreeRecording.Checked Then
                        ' Free recording uses its own lock value together with record mode 2,
                        ' which the Stopped branch removes again.
                        Session.SetSTMProperty("player_locked", CObj(Enums.GetPlayerLockFreeRecord), True, False)
                        Session.SetSTMProperty("activity_record_mode", CObj(2), True, False)
                    Else
                        ' Common way to kick-off activity
                        Session.RemoveSTMProperty("activity_record_mode", False)
                        If Me.chkAllowFileArea.Checked Then
                            ' Uses the regular activity lock value with a fixed set of bits
                            ' toggled by Xor. Xor flips each listed bit, so a bit set in the
                            ' regular value is cleared and a clear one is set.
                            Session.SetSTMProperty("player_locked", CObj(Enums.GetPlayerLockRegularActivity Xor 1048576 Xor 524288 Xor 512 Xor 8388608 Xor 2097152 Xor 2 Xor 8192), True, False)
                        Else
                            Session.SetSTMProperty("player_locked", CObj(Enums.GetPlayerLockRegularActivity), True, False)
                        End If
                    End If

                    ' A fresh start passes True as the session-start flag, which lets
                    ' OpenGroupAudios allow media sources. A continue from Pause passes False.
                    OpenGroupAudios(True, Not m_bContinue)
                End If
                ' Grouping and option controls stay locked while the activity runs.
                EnableActivityControls(False)
                m_bContinue = False

            Case Enums.SessionStates.Pause
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False

                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection
                If is_connection Then
                    ' Pausing closes the audio of every group without re-evaluating media sources.
                    OpenGroupAudios(False, False)
                End If
                EnableActivityControls(False)

                m_bContinue = True

            ' Stopping frees the lock button. Replay is enabled when connected if either recording
            ' option is on; otherwise IsReplayPossible decides.
            Case Enums.SessionStates.Stopped
                btnFreeLock.Enabled = is_connection
                If Me.chkRecordDiscussion.Checked Then
                    btnReplay.Enabled = is_connection
                Else
                    If Me.chkFreeRecording.Checked Then
                        btnReplay.Enabled = is_connection
                    Else
                        btnReplay.Enabled = IsReplayPossible()
                    End If
                End If

                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                If is_connection Then
                    ' Closes the group audio before any recording is collected.
                    OpenGroupAudios(False, False)
                End If
                EnableActivityControls(is_connection)
                m_bContinue = False

                If Me.chkRecordDiscussion.Checked Or Me.chkFreeRecording.Checked Then
                    ' Stops playback before opening the collect window. The window is modal, so
                    ' the unlocking below runs only after it closes.
                    MySTM.PlayerStop(Session, False)
                    ShowCollectWindow()
                End If

                ' put this at the end or kick-off playback fails - depends on integer settings
                If is_connection Then
                    If Me.chkFreeRecording.Checked Then
                        Session.RemoveSTMProperty("activity_record_mode", False)
                    End If
                    ' Clears the lock by writing 0, which ends the activity's restrictions on the
                    ' students' players.
                    Session.SetSTMProperty("player_locked", 0, True, False)
                End If
        End Select
    End Sub

#End Region

#Region " Student Selection "

    ''' <summary>
    ''' Handles one click in free selection. A student in the current group is taken out of it. A
    ''' student in another group dissolves that whole group. An ungrouped student is added, and when
    ''' the count reaches the group size the group is created and a new empty current group is
    ''' started. For example, with size 3 the third click gives 3 = 3, so CreateGroup runs.
    ''' </summary>
    Friend Overrides Sub SelectedStudentChanged(ByVal oStud As clsUser)
        If ((Not oStud.Group Is Nothing)) Then
            ' Student already added into group

            If (oStud.Group.ID = m_oCurrentGroup.ID) Then
                ' User wants delete student from the current group
                If (m_oCurrentGroup.users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture))) Then
                    m_oCurrentGroup.users.Remove(oStud.ID.ToString(CultureInfo.InvariantCulture))
                    oStud.Group = Nothing
                End If
            Else
                ' User has clicked student in another group -> remove others
                RemoveSTMGroup(oStud.Group)
            End If
        Else
            ' Student is not in group
            ' Selected student is not in current group -> Adding time
            If (Not m_oCurrentGroup.users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture))) Then
                m_oCurrentGroup.users.Add(oStud.ID.ToString(CultureInfo.InvariantCulture), oStud)
            End If

            ' Set student to current grouplist (added or removed previous)
            oStud.Group = m_oCurrentGroup

            ' Control group sizes
            ValidateGroupSize()
            ' ValidateGroupSize has just clamped the text to the current student count, so the
            ' size read here is within range.
            Dim iTemp As Integer = CInt(Val(txtGroupSize.Text))

            If (m_oCurrentGroup.users.Count = iTemp) Then
                ' Current group is formed -> Make group
                CreateGroup(m_oCurrentGroup)
                ' Students of the finished group go back to black; a group still being formed is
                ' shown in red by the Else branch below.
                HilightGroup(m_oCurrentGroup, False)

                ' Create new group - for next group
                m_oCurrentGroup = New clsGroup With {
                    .ID = APPMODEL.Controller.GetNextGroupID().ToString,
                    .Label = (LOCAL.Text("ACT_DISC_GROUP", "Group") + " " + Me.Session.Label + GetNextGroupLabel())
                }
                ' Focus returns to btnSelect so the tutor can press Done directly.
                btnSelect.Focus()
            Else
                HilightGroup(m_oCurrentGroup, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Overridden with an empty body, so changes in the student count cause no work in this view.
    ''' </summary>
    Friend Overrides Sub StudentCountChanged()
    End Sub
    ''' <summary>
    ''' Locks start, the grouping panel, the options and both radio buttons while students are being
    ''' selected; StudentSelectionEnded unlocks them again.
    ''' </summary>
    Friend Overrides Sub StudentSelectionStarted()
        MyBase.StudentSelectionStarted()

        btnStartActivity.Enabled = False
        pnlFixedGroupSize.Enabled = False
        If Not pnlOptionControls Is Nothing Then pnlOptionControls.Enabled = False
        rbAllStuds.Enabled = False
        rbFixedGroupSize.Enabled = False
    End Sub
    Friend Overrides Sub StudentSelectionEnded()
        MyBase.StudentSelectionEnded()

        btnStartActivity.Enabled = is_connection
        pnlFixedGroupSize.Enabled = True
        If Not pnlOptionControls Is Nothing Then pnlOptionControls.Enabled = True
        rbAllStuds.Enabled = True
        rbFixedGroupSize.Enabled = True
    End Sub
    ''' <summary>
    ''' When the pause was caused by a call, both start and end are disabled together with the
    ''' grouping controls, so the activity cannot be continued or ended from here while paused that
    ''' way.
    ''' </summary>
    Public Overrides Sub PauseActivity(ByVal bPause As Boolean)
        MyBase.PauseActivity(bPause)

        If (Session.State = Enums.SessionStates.Pause) AndAlso Session.is_PausedByCall Then
            btnStartActivity.Enabled = False
            btnEndActivity.Enabled = False
            EnableActivityControls(False)
        End If
    End Sub

#End Region

#Region " Student join and left session "

    ''' <summary>
    ''' In "All students" mode, a joining student goes straight into the current group and into that
    ''' group's state-manager session. For example, with 4 students rbAllStuds_CheckedChanged made
    ''' one group of 4; a fifth student who joins becomes its fifth member.
    ''' </summary>
    Friend Overrides Sub StudentJoinedSession(ByVal oStud As clsUser)
        MyBase.StudentJoinedSession(oStud)

        If rbAllStuds.Checked Then
            ' Adding time - > Add to current group

            If Not m_oCurrentGroup.users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture)) Then
                m_oCurrentGroup.users.Add(oStud.ID.ToString(CultureInfo.InvariantCulture), oStud)
                MySTM.AddStudentToGroupSession(oStud, m_oCurrentGroup)
            End If
        End If

        ' Raises the trackbar maximum and clamps the size to the new student count.
        ValidateGroupSize()

        ' Re-enables the panels and grouping controls, which may have been disabled while no
        ' student was accepted.
        EnablePanels(True)
        EnableActivityControls(True)
    End Sub
    ''' <summary>
    ''' Only a leaver who is in the current group is removed, both from its user list and from its
    ''' state-manager session. Members of finished groups keep their membership.
    ''' </summary>
    Friend Overrides Sub StudentLeftSession(ByRef oStud As clsUser)
        ' Removing student from group if he is still in session
        If ((Not oStud.Group Is Nothing) AndAlso (Not m_oCurrentGroup Is Nothing)) Then
            If oStud.Group.ID = m_oCurrentGroup.ID Then
                If (m_oCurrentGroup.users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture))) Then
                    m_oCurrentGroup.users.Remove(oStud.ID.ToString(CultureInfo.InvariantCulture))
                    RemoveStudentFromSTMGroup(oStud, oStud.Group)
                End If
            End If
        End If
    End Sub

#End Region

#Region " Create option controls "

    ''' <summary>
    ''' Builds the three option check boxes into pnlOptionControls and positions that panel under
    ''' pnlActivityOptions. With bCreate False the panel is only hidden, not rebuilt. The check
    ''' boxes are disabled while a session is running or paused.
    ''' </summary>
    Private Sub CreateOptionControls(ByVal bCreate As Boolean)
        Const iOptIndent As Integer = 5
        If bCreate Then

                Dim session_started As Boolean = (Session.State = Enums.SessionStates.InSession) Or (Session.State = Enums.SessionStates.Pause)

                If (pnlOptionControls Is Nothing) Then pnlOptionControls = New Panel()

                With pnlOptionControls
                    Me.picActBG.Controls.Add(Me.pnlOptionControls)
                    .Parent = Me.picActBG
                    .Location = New Point(pnlActivityOptions.Left, pnlActivityOptions.Top + pnlActivityOptions.Height + 5)
                    .BackColor = Me.picMediaControlsBG.BackColor
                    ' The panel takes its width from the media source combo box and its background
                    ' from the media controls area.
                    .Size = New System.Drawing.Size(Me.cboxMediaSources.Width, 70)
                    .BorderStyle = BorderStyle.Fixed3D
                    .BringToFront()
                End With

                With Me.chkAllowFileArea
                    pnlOptionControls.Controls.Add(Me.chkAllowFileArea)
                    .Parent = pnlOptionControls
                    .Location = New Point(iOptIndent, 5)
                    .AutoSize = True
                    ' The file-area option is reset to unchecked each time the controls are built.
                    .Checked = False
                    .Enabled = Not session_started
                End With
                With Me.chkRecordDiscussion
                    pnlOptionControls.Controls.Add(Me.chkRecordDiscussion)
                    .Parent = pnlOptionControls
                    .Location = New Point(iOptIndent, Me.chkAllowFileArea.Bottom)
                    .AutoSize = True
                    .Enabled = APPMODEL.RecordingEnabled And Not session_started
                End With
                With Me.chkFreeRecording
                    pnlOptionControls.Controls.Add(Me.chkFreeRecording)
                    .Parent = pnlOptionControls
                    .Location = New Point(iOptIndent, Me.chkRecordDiscussion.Bottom)
                    .AutoSize = True
                    .Enabled = APPMODEL.RecordingEnabled And Not session_started
                End With

                ' Sizes the client area so that the last check box fits, with the indent used
                ' again as a bottom margin.
                pnlOptionControls.ClientSize = New System.Drawing.Size(Me.pnlOptionControls.ClientSize.Width, Me.chkFreeRecording.Bottom + iOptIndent)
        End If

        pnlOptionControls.Visible = bCreate

    End Sub

#End Region

#Region " Create group "

    ''' <summary>
    ''' Registers the group in the application-wide APPMODEL.Groups and in this view's myGroups,
    ''' each guarded against a duplicate key, and then asks the state manager to create a group
    ''' session with the group's ID. The group's STMSession is not set here, which is why the remove
    ''' methods handle a group whose session does not exist yet.
    ''' </summary>
    Private Sub CreateGroup(ByVal oGroup As clsGroup)
        APPLOG.WriteLine("<- CreateGroup               ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture))

        If Not APPMODEL.Groups.ContainsKey(oGroup.ID.ToString(CultureInfo.InvariantCulture)) Then
            APPMODEL.Groups.Add(oGroup.ID.ToString(CultureInfo.InvariantCulture), oGroup)
        End If

        If Not myGroups.ContainsKey(oGroup.ID.ToString(CultureInfo.InvariantCulture)) Then
            myGroups.Add(oGroup.ID.ToString(CultureInfo.InvariantCulture), oGroup)
        End If
        MySTM.Statemanager.CommonOperations.CreateSession(MySTM.Classroom, oGroup.ID.ToString(CultureInfo.InvariantCulture), STM.Enums.SessionType.Group)
    End Sub

#End Region

#Region " Enable / diasble controls "

    ''' <summary>
    ''' bEnable is forced to False when no student is accepted. The recording options, the file-area
    ''' option and the radio buttons also require that no session is running or paused. The fixed
    ''' and random buttons switch between one icon pair for enabled and another for disabled.
    ''' </summary>
    Private Sub EnableActivityControls(ByVal bEnable As Boolean)

        Dim bStarted As Boolean = (Session.State = Enums.SessionStates.InSession) Or (Session.State = Enums.SessionStates.Pause)
        bEnable = bEnable And (Session.Controller.GetAcceptedUsersCount > 0)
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
        btnRandom.ButtonRefresh()
        btnFixed.ButtonRefresh()

        txtGroupSize.Enabled = bEnable
        chkClearGroups.Enabled = bEnable
        chkGroupOrphans.Enabled = bEnable

        chkRecordDiscussion.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bStarted
        chkFreeRecording.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bStarted

        chkAllowFileArea.Enabled = bEnable And Not bStarted
        rbAllStuds.Enabled = bEnable And (Session.Controller.GetAcceptedUsersCount > 0) And Not bStarted
        rbFixedGroupSize.Enabled = rbAllStuds.Enabled
        tbGroupSize.Enabled = bEnable

        ' The panels follow the radio buttons, so they are enabled only under the same conditions.
        EnablePanels(rbAllStuds.Enabled)
    End Sub

    ''' <summary>
    ''' pnlActivityOptions needs only a stopped session. pnlFixedGroupSize also needs at least one
    ''' accepted student.
    ''' </summary>
    Private Sub EnablePanels(ByVal bEnable As Boolean)

        Dim bStarted As Boolean = (Session.State = Enums.SessionStates.InSession) Or (Session.State = Enums.SessionStates.Pause)
        pnlActivityOptions.Enabled = bEnable And Not bStarted
        pnlFixedGroupSize.Enabled = bEnable And (Session.Controller.GetAcceptedUsersCount > 0) And Not bStarted

    End Sub

#End Region

#Region " Group Utilities "

    ''' <summary>
    ''' Increments before formatting, so the first label after a reset is "1". Callers append it
    ''' directly to the session label, with no space in between.
    ''' </summary>
    Private Function GetNextGroupLabel() As String
        m_iGroupLabelCounter += 1
        Return m_iGroupLabelCounter.ToString(CultureInfo.InvariantCulture)
    End Function

#End Region

#Region " Group formation Utilities "

    ''' <summary>
    ''' Shared helper. Red marks the members of a group still being formed and black a finished
    ''' group. A Nothing group does nothing, which the end of btnSelect_ButtonMouseClick relies on.
    ''' </summary>
    Public Shared Sub HilightGroup(ByVal oGroup As clsGroup, ByVal bHilight As Boolean)
        If Not (oGroup Is Nothing) Then
            For Each oUser As clsUser In oGroup.users.Values
                If bHilight Then
                    oUser.View.lblPairPos.ForeColor = System.Drawing.Color.Red
                    oUser.View.lblPairName.ForeColor = System.Drawing.Color.Red
                Else
                    oUser.View.lblPairPos.ForeColor = System.Drawing.Color.Black
                    oUser.View.lblPairName.ForeColor = System.Drawing.Color.Black
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Blocks a start with a warning when no group exists. A paused session passes even with no
    ''' groups.
    ''' </summary>
    Private Function IsGroupsFormed() As Boolean
        If (myGroups.Count = 0) And (Session.State <> Enums.SessionStates.Pause) Then
            MessageBox.Show(LOCAL.Text("ACT_DISC_CREATE_GROUPS", "There are not any groups formed, please create at least one group to continue!"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Splits sesStuds into groups of the current size and registers each group. It removes
    ''' students from sesStuds, so the caller's list is emptied or shrunk. For example, 7 students
    ''' with size 3 give 7\3 = 2 groups: with orphans grouped, they are 3 and 4; without, they are 3
    ''' and 3 and one student stays ungrouped.
    ''' </summary>
    Private Sub MakeGroups(ByVal bRandom As Boolean, ByVal sesStuds As SortedList(Of String, clsUser))
        Dim iRandom As Integer
        Dim myUser As clsUser
        Dim myGroup As clsGroup = Nothing

        ValidateGroupSize()

        Dim lGroupSize As Integer = CInt(Val(txtGroupSize.Text))
        Dim lGroupCount As Integer = sesStuds.Count \ lGroupSize
        ' Fewer students than the size still give one group. For example, 1 student with size 2
        ' gives 0, which is raised to 1. An empty list gives no group.
        If (lGroupCount = 0) And (sesStuds.Count > 0) Then lGroupCount = 1

        For lGroupIndex As Integer = 1 To lGroupCount
            myGroup = New clsGroup With {.ID = APPMODEL.Controller.GetNextGroupID().ToString}

            ' Check really last group
            If (lGroupIndex = lGroupCount) And chkGroupOrphans.Checked Then

                ' Last groups can be more group-size
                For Each user In sesStuds.Values
                    ' Copies everyone left over into the last group and clears the list only after
                    ' the loop, so the list is not changed while it is being enumerated.
                    myGroup.users.Add(user.ID.ToString(CultureInfo.InvariantCulture), user)
                Next
                sesStuds.Clear()
            Else

                ' Make "full"-groups
                For lIndex As Integer = 1 To lGroupSize
                    If sesStuds.Count = 0 Then Exit For

                    If bRandom Then
                        ' Rnd is in [0, 1). Flooring Count * Rnd gives each index in
                        ' 0..Count-1 the same chance. Example with 4 left: 4 * 0.9 = 3.6 floors
                        ' to 3, the last index.
                        iRandom = CInt(Int(sesStuds.Count * CDbl(Rnd())))
                        myUser = New clsUser
                        myUser = sesStuds.Values.Item(iRandom)
                        myGroup.users.Add(myUser.ID.ToString(CultureInfo.InvariantCulture), myUser)
                        sesStuds.Remove(myUser.ID.ToString(CultureInfo.InvariantCulture))
                    Else
                        myUser = New clsUser
                        ' Fixed order always takes the first entry, so groups follow the key order
                        ' of the list the caller supplies.
                        myUser = sesStuds.Values.Item(0)
                        myGroup.users.Add(myUser.ID.ToString(CultureInfo.InvariantCulture), myUser)
                        sesStuds.Remove(sesStuds.Keys.Item(0))
                    End If
                Next
            End If
            ' The label is assigned only after the group has been filled, and each group uses up
            ' one counter value.
            myGroup.Label = (LOCAL.Text("ACT_DISC_GROUP", "Group") + " " + Me.Session.Label + GetNextGroupLabel())
            CreateGroup(myGroup)
            HilightGroup(myGroup, False)
        Next

        ' Set last group as a current group
        If (lGroupCount = 1) AndAlso (Not myGroup Is Nothing) Then
            ' Setting values...
            m_oCurrentGroup = myGroup
        End If

    End Sub

    ''' <summary>
    ''' Opens or closes the audio of every group in myGroups. Media sources are allowed only when
    ''' bSesStart is True: with a file source APPMODEL.StreamTutorMediaFile decides, otherwise any
    ''' of the three option check boxes allows them.
    ''' </summary>
    Private Sub OpenGroupAudios(ByVal bOpen As Boolean, ByVal bSesStart As Boolean)
        Dim allow_sources As Boolean = False
        If bSesStart Then
            If (Me.is_file_source) Then
                allow_sources = APPMODEL.StreamTutorMediaFile
            Else
                allow_sources = (chkRecordDiscussion.Checked) Or (chkFreeRecording.Checked) Or (chkAllowFileArea.Checked)
            End If
        End If

        For Each oGroup As clsGroup In myGroups.Values
            MySTM.GroupAudioActivate(oGroup.STMSession, bOpen, chkRecordDiscussion.Checked, allow_sources, False, chkFreeRecording.Checked)
        Next
    End Sub

#End Region

#Region " STM Group Utilities "

    ''' <summary>
    ''' Works in two passes. The first detaches every student from every group; the second deletes
    ''' each group's state-manager session. A group whose session is not created yet is marked
    ''' DeleteWhenCreated instead. It then empties myGroups and restarts label numbering, but it
    ''' does not touch m_oCurrentGroup.
    ''' </summary>
    Private Sub RemoveAllSTMGroups()
        For Each oGroup As clsGroup In myGroups.Values
            RemoveAllStudentsFromSTMGroup(oGroup)
        Next

        For Each oGroup As clsGroup In myGroups.Values

            If Not oGroup.STMSession Is Nothing Then

                ' Without a state manager, the session is left as it is and nothing is logged.
                If Not MySTM.Statemanager Is Nothing Then
                    APPLOG.WriteLine("<- Remove group              ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture))
                    MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, oGroup.STMSession)
                End If
            Else
                APPLOG.WriteLine("Remove group failed              ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture) & "  Group is not created yet -> Remove when created")
                oGroup.DeleteWhenCreated = True
            End If
        Next

        myGroups.Clear()
        m_iGroupLabelCounter = 0
    End Sub

    ''' <summary>
    ''' Dissolves one group: it detaches its students, empties its user list, deletes its session or
    ''' marks the group for deletion once the session exists, and drops it from myGroups.
    ''' </summary>
    Private Sub RemoveSTMGroup(ByVal oGroup As clsGroup)

        RemoveAllStudentsFromSTMGroup(oGroup)
        oGroup.users.Clear()

        If Not oGroup.STMSession Is Nothing Then
            APPLOG.WriteLine("<- Remove group              ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture))
            MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, oGroup.STMSession)
        Else
            APPLOG.WriteLine("Remove group failed              ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture) & "  Group is not created yet -> Remove when created")
            oGroup.DeleteWhenCreated = True
        End If
        myGroups.Remove(oGroup.ID.ToString(CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Returns the state manager's result, or False when the group has no session, the user has no
    ''' STM user or there is no state manager.
    ''' </summary>
    Private Shared Function RemoveStudentFromSTMGroup(ByVal oUser As clsUser, ByVal oGroup As clsGroup) As Boolean
        Dim bTemp As Boolean

        If (Not oGroup.STMSession Is Nothing) AndAlso (Not oUser.STMUser Is Nothing) AndAlso (Not MySTM.Statemanager Is Nothing) Then
            APPLOG.WriteLine("<- RemoveStudentFromSTMGroup ID: " & oUser.ID.ToString(CultureInfo.InvariantCulture) & "  Group: " & oGroup.ID.ToString(CultureInfo.InvariantCulture))

            bTemp = MySTM.Statemanager.CommonOperations.RemoveUserFromSession(MySTM.Classroom, oGroup.STMSession, oUser.STMUser)
        End If

        Return bTemp
    End Function

    ''' <summary>
    ''' Also stops monitoring a student who belongs to the group. Each user's Group is cleared even
    ''' when the state-manager removal was skipped; the group's own user list is left unchanged.
    ''' </summary>
    Private Shared Sub RemoveAllStudentsFromSTMGroup(ByVal oGroup As clsGroup)

        For Each user In oGroup.users.Values
            If APPMODEL.MonitoredStudent Is user Then APPMODEL.MonitoredStudent = Nothing

            RemoveStudentFromSTMGroup(user, oGroup)
            user.Group = Nothing
        Next
    End Sub

#End Region

#Region " Collect Wnd "

    ''' <summary>
    ''' During a system test, the test window's collect setting decides both whether the window
    ''' opens at all and whether it collects automatically. With discussion recording, the first
    ''' member of each non-empty group stands for that group in GroupAudioStudents; with free
    ''' recording that list stays empty.
    ''' </summary>
    Private Sub ShowCollectWindow()
        Dim selectedStudents As New SortedList

        Dim fAutoCollect As Boolean = False
        Dim bAllowCollect As Boolean = True
        If APPMODEL.SystemTestActive Then
            bAllowCollect = APPVIEW.SystemTestWindow.CollectEnabled
            fAutoCollect = bAllowCollect
        End If


        If bAllowCollect Then
            If chkRecordDiscussion.Checked Then
                For Each selectedGroup As clsGroup In myGroups.Values
                    If selectedGroup.Users.Count > 0 Then
                        Dim usr As clsUser = selectedGroup.Users.Values.Item(0)
                        selectedStudents.Add(usr.ID.ToString, usr)
                    End If
                Next
            End If
            fCollectFiles = New frmFileCollect
            With fCollectFiles
                .Owner = APPVIEW
                .Session = Me.Session
                If chkFreeRecording.Checked Then
                    .CollectType = frmFileCollect.FileCollectType.GroupAudioFileFreeRecording
                End If
                If chkRecordDiscussion.Checked Then
                    ' If both options were checked, the discussion type set here replaces the
                    ' free-recording type; the check box handlers normally keep only one of them
                    ' checked.
                    .CollectType = frmFileCollect.FileCollectType.GroupAudioFile
                End If

                If APPMODEL.SystemTestActive Then
                    fAutoCollect = APPVIEW.SystemTestWindow.CollectEnabled
                End If
                .AutoCollect = fAutoCollect

                .GroupAudioStudents = selectedStudents
                ' Offsets the dialog from the main window's center. For example, Top 100 and
                ' Height 600 give 100 + 300 - 40 = 360.
                .Top = CType(APPVIEW.Top + APPVIEW.Height / 2 - 40, Integer)
                .Left = CType(APPVIEW.Left + APPVIEW.Width / 2 - 30, Integer)
                ' ShowDialog blocks until the window closes; only then is the session reference
                ' cleared and the form disposed.
                .ShowDialog()
                .Session = Nothing

                .Dispose()
            End With


            selectedStudents.Clear()
        End If
    End Sub

#End Region


#Region " Private Class Utils "

    ''' <summary>
    ''' Maps each session state to the start button's label (Start, Pause or Continue);
    ''' CultureChanged uses it to relabel the button in the current language.
    ''' </summary>
    Private Sub UpdateStateButtonTexts(ByVal iState As Enums.SessionStates)
        Select Case iState
            Case Enums.SessionStates.Unknown
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case Enums.SessionStates.InSession
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case Enums.SessionStates.Pause
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case Enums.SessionStates.Stopped
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        End Select
    End Sub

    ''' <summary>
    ''' Clamps the text to the accepted-user count and sets the trackbar Maximum. Example: 5
    ''' students and "8" gives "5"; 2 students always gives "2". Anything below 2 is raised to
    ''' 2, and each Text assignment fires TextChanged. Val of non-numeric text is 0.
    ''' </summary>
    Private Sub ValidateGroupSize()
        ' Set right values to group size

        Dim iSesStudCount As Integer = Me.Session.Controller.GetAcceptedUsers.Count
        ' Each Text assignment below re-enters through txtGroupSize_TextChanged into
        ' UpdateGroupSizeInfo, which also moves the trackbar Value.
        Dim iGroupSize As Integer = CInt(Val(Me.txtGroupSize.Text.Trim))

        If iSesStudCount <= 2 Then
            Me.txtGroupSize.Text = (2).ToString
            Me.tbGroupSize.Maximum = 2
        Else
            ' Maximum is raised before the text changes, so the trackbar Value that the
            ' TextChanged path sets stays within range. For example, 8 students and text "8" need
            ' Maximum 8 first.
            Me.tbGroupSize.Maximum = iSesStudCount
            If iGroupSize > iSesStudCount Then
                Me.txtGroupSize.Text = iSesStudCount.ToString()
            Else
                Me.txtGroupSize.Text = Math.Max(iGroupSize, 2).ToString()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the clamped size to both the text box and the trackbar. For example, 9 with 6
    ''' students gives 6, 1 gives 2 without querying the count, and any value with 2 or fewer
    ''' students gives 2.
    ''' </summary>
    Private Sub UpdateGroupSizeInfo(ByVal Value As Integer)
        ' Controls if given group size is correct. If not modifies it.
        ' Highest group size is student count and lowest is 2.

        Dim iStudCount As Integer
        Dim iGroup As Integer

        If Value < 2 Then
            iGroup = 2
        Else
            iStudCount = Me.Session.Controller.GetAcceptedUsers().Count

            If iStudCount <= 2 Then
                iGroup = 2
            Else
                If Value > iStudCount Then
                    iGroup = iStudCount
                Else
                    iGroup = Value
                End If
            End If
        End If

        Me.txtGroupSize.Text = iGroup.ToString()
        Me.tbGroupSize.Value = iGroup
    End Sub
    ''' <summary>
    ''' Picks Invoke or BeginInvoke as one delegate. BeginInvoke queues the change and returns at
    ''' once; Invoke runs it before returning. When the button is down, the panel grows to show both
    ''' check boxes and is brought to the front over the controls below; when it is up, the panel
    ''' shrinks to end just under the grouping buttons.
    ''' </summary>
    Private Sub UpdateGroupSizeOptionsPanel(Optional ByVal [async] As Boolean = True)

        ' Both Invoke and BeginInvoke take a Delegate and return an object, so either method fits
        ' this Func through delegate relaxation.
        Dim begin As Func(Of System.Delegate, Object)

        If [async] Then
            begin = AddressOf Me.btnGroupOptions.BeginInvoke
        Else
            begin = AddressOf Me.btnGroupOptions.Invoke
        End If

        If Me.btnGroupOptions.ButtonState = CmdButton.CmdButton.ButtonStateType.StateDown Then
            begin(
                Sub()
                    Me.btnGroupOptions.ButtonToolTip = LOCAL.Text("ACT_RTABLE_TTIP_CLOSE_OPTIONS", "Close options")
                    Me.pnlFixedGroupSize.SuspendLayout()
                    Me.btnGroupOptions.ButtonIconIndex = 87
                    Me.pnlFixedGroupSize.Height = Me.chkGroupOrphans.Bottom + 5
                    Me.pnlFixedGroupSize.BringToFront()
                    Me.pnlFixedGroupSize.ResumeLayout()
                    Me.pnlFixedGroupSize.PerformLayout()
                End Sub
            )
        Else
            begin(
                Sub()
                    Me.btnGroupOptions.ButtonToolTip = LOCAL.Text("ACT_RTABLE_TTIP_VIEW_GO", "View grouping options")
                    Me.pnlFixedGroupSize.SuspendLayout()
                    Me.btnGroupOptions.ButtonIconIndex = 88
                    Me.pnlFixedGroupSize.Height = Me.btnFixed.Bottom + 10
                    Me.pnlFixedGroupSize.ResumeLayout()
                    Me.pnlFixedGroupSize.PerformLayout()
                End Sub
            )
        End If
    End Sub

#End Region

#Region " Button Handlers "

    ''' <summary>
    ''' Discards all groups and regroups the connected users, in the order
    ''' GetConnectedUsersInFixedOrder returns, at the current size.
    ''' </summary>
    Private Sub btnFixed_ButtonMouseClick(ByVal sender As Object) Handles btnFixed.ButtonMouseClick
        Dim tmpSesStuds As New SortedList(Of String, clsUser)

        RemoveAllSTMGroups()

        tmpSesStuds = Me.Session.Controller.GetConnectedUsersInFixedOrder()
        MakeGroups(False, tmpSesStuds)

        EnablePanels(True)

        Me.btnFixed.Focus()
    End Sub

    ''' <summary>
    ''' Randomize seeds Rnd from the system timer, so repeated clicks give different groupings.
    ''' Accepted users are grouped, not just connected ones.
    ''' </summary>
    Private Sub btnRandom_ButtonMouseClick(ByVal sender As Object) Handles btnRandom.ButtonMouseClick
        Dim tmpSesStuds As New SortedList(Of String, clsUser)

        Randomize()

        RemoveAllSTMGroups()

        tmpSesStuds = Session.Controller.GetAcceptedUsers()
        MakeGroups(True, tmpSesStuds)

        EnablePanels(True)

        Me.btnRandom.Focus()
    End Sub

    ''' <summary>
    ''' The semi-toggle's down state starts free selection and its up state (Done) ends it. On Done
    ''' with orphan grouping on, the ungrouped students join the current group, which is then
    ''' handled by size. With 1 student, that student joins the group whose ID is one lower, if that
    ''' group exists in myGroups (for example group "7" when the current one is "8"). With 2 up to
    ''' the size, the group is created. With more, it is split by MakeGroups. With none, the current
    ''' group is dropped.
    ''' </summary>
    Private Sub btnSelect_ButtonMouseClick(ByVal sender As Object) Handles btnSelect.ButtonMouseClick
        Dim oStud As clsUser
        Dim tmpSesStuds As New SortedList(Of String, clsUser)
        Dim iCurrentGroupSize As Integer
        Dim iSelectedStudsCount As Integer

        If btnSelect.ButtonState = CmdButton.CmdButton.ButtonStateType.StateDown Then

            ' Clear existing groups
            If chkClearGroups.Checked Then
                RemoveAllSTMGroups()
            End If

            btnFixed.Enabled = False
            btnFixed.ButtonState = CmdButton.CmdButton.ButtonStateType.StateUp
            btnSelect.Enabled = True
            btnSelect.ButtonState = CmdButton.CmdButton.ButtonStateType.StateDown
            btnRandom.Enabled = False
            btnRandom.ButtonState = CmdButton.CmdButton.ButtonStateType.StateUp
            btnStartActivity.Enabled = False

            btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_DONE", "Done")

            Me.Session.StudentSelectionState = BrandPridelio.TutorCommon.StudSelectionState.FreeSelection
            ' Loads the selection cursor from a resource stored next to this class's type.
            APPVIEW.Cursor = New Cursor(Me.GetType, "Selecting.cur")

            ' - Create new group - for next group
            m_oCurrentGroup = New clsGroup With {
                .ID = APPMODEL.Controller.GetNextGroupID().ToString,
                .Label = LOCAL.Text("ACT_DISC_GROUP", "Group") + " " + Session.Label + GetNextGroupLabel()
            }
        Else
            EnableActivityControls(True)
            btnStartActivity.Enabled = True
            btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_SELECT", "Select")

            Me.Session.StudentSelectionState = BrandPridelio.TutorCommon.StudSelectionState.NotSelected
            APPVIEW.Cursor = Cursors.Default

            ' Without orphan grouping, the partly formed group is abandoned and its members are
            ' marked ungrouped again.
            If chkGroupOrphans.Checked = False Then
                ' Free situation - removing all selected users... don't create group
                For Each oStud In m_oCurrentGroup.users.Values
                    oStud.Group = Nothing
                Next
                m_oCurrentGroup = Nothing
            Else
                ' Removing group leaders which are not already in current group (already added Earlier)
                tmpSesStuds = Me.Session.Controller.GetUnGroupedUsers(m_oCurrentGroup)

                ' All Tutors are now are added into "tmpSesStuds" list
                ' Removing those who are already in current group (added earlier by MouseClick)

                For Each oStud In tmpSesStuds.Values
                    If (Not m_oCurrentGroup.users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture))) Then m_oCurrentGroup.users.Add(oStud.ID.ToString(CultureInfo.InvariantCulture), oStud)
                Next

                ValidateGroupSize()

                iCurrentGroupSize = CInt(Val(txtGroupSize.Text))
                iSelectedStudsCount = m_oCurrentGroup.users.Count

                ' If no group with the next lower ID exists, the single student stays in an
                ' unregistered current group.
                If iSelectedStudsCount = 1 Then
                    ' Only one stud in current group
                    If myGroups.ContainsKey((CInt(m_oCurrentGroup.ID) - 1).ToString()) Then
                        ' Can be added to previous group
                        Dim tmpGroup As clsGroup
                        tmpGroup = CType(myGroups.Item((CInt(m_oCurrentGroup.ID) - 1).ToString), clsGroup)
                        oStud = m_oCurrentGroup.users.Values.Item(0)
                        tmpGroup.users.Add(oStud.ID.ToString(CultureInfo.InvariantCulture), oStud)
                        oStud.Group = tmpGroup
                        MySTM.AddStudentToGroupSession(oStud, tmpGroup)

                        ' Adding all students(tutors) of new current group into the clsUser.MyGroup property
                        For Each oStud In tmpGroup.users.Values
                            oStud.Group = tmpGroup
                        Next
                    End If
                ElseIf (iSelectedStudsCount >= 2) And (iSelectedStudsCount <= iCurrentGroupSize) Then

                    ' Correct amount of students -> Make Group
                    CreateGroup(m_oCurrentGroup)
                ElseIf iSelectedStudsCount > iCurrentGroupSize Then
                    ' Too much studs -> make automatic groups

                    MakeGroups(False, m_oCurrentGroup.users)
                Else
                    ' selection end
                    m_oCurrentGroup = Nothing
                End If

            End If
        End If

        HilightGroup(m_oCurrentGroup, False)
        Me.btnSelect.Focus()
    End Sub

    ''' <summary>
    ''' Any nonzero lock value, read through CBool, is cleared to 0. Otherwise the same lock value
    ''' that the InSession branch of SessionStateChanged would set for the current options is
    ''' applied again. CBool treats a missing property (Nothing) as False.
    ''' </summary>
    Private Sub FreeLock_ButtonMouseClick(ByVal sender As Object) Handles btnFreeLock.ButtonMouseClick
        If CBool(Session.GetSTMProperty("player_locked")) Then
            Session.SetSTMProperty("player_locked", 0, True, False)
        Else
            If Me.chkFreeRecording.Checked Then
                Session.SetSTMProperty("player_locked", CObj(Enums.GetPlayerLockFreeRecord), True, False)
            Else
                If Me.chkAllowFileArea.Checked Then
                    Session.SetSTMProperty("player_locked", CObj(Enums.GetPlayerLockRegularActivity Xor 1048576 Xor 524288 Xor 512 Xor 8388608 Xor 2097152 Xor 2 Xor 8192), True, False)
                Else
                    Session.SetSTMProperty("player_locked", CObj(Enums.GetPlayerLockRegularActivity), True, False)
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Stopping before starting restarts playback from the player's start rather than resuming it.
    ''' </summary>
    Private Sub btnReplay_ButtonMouseClick(ByVal sender As Object) Handles btnReplay.ButtonMouseClick
        MySTM.PlayerStop(Session, False)
        MySTM.PlayerStart(Session)
    End Sub

    Private Sub btnGroupOptions_ButtonMouseClick(ByVal sender As Object) Handles btnGroupOptions.ButtonMouseClick
        UpdateGroupSizeOptionsPanel()
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Every trackbar movement goes through the same clamping as typed input.
    ''' </summary>
    Private Sub tbGroupSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGroupSize.ValueChanged
        UpdateGroupSizeInfo(tbGroupSize.Value)
    End Sub
    Private Sub txtGroupSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGroupSize.TextChanged
        ' Val gives 0 for empty or non-numeric text, so clearing the box while typing is left
        ' alone by the check below. A focused entry of 2 or more is clamped at once; for example,
        ' typing "12" with 8 students rewrites the box to "8".
        Dim iValue As Integer = CInt(Val(txtGroupSize.Text.Trim))
        ' While the tutor is still typing, a partial entry below 2 is left as it is.
        If iValue < 2 AndAlso txtGroupSize.Focused Then Return
        UpdateGroupSizeInfo(iValue)
    End Sub
    Private Sub txtGroupSize_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGroupSize.Leave
        ' Applies the final clamp when focus leaves, including entries below 2 that were skipped
        ' while typing; for example, "1" becomes "2".
        UpdateGroupSizeInfo(CInt(Val(txtGroupSize.Text.Trim)))
    End Sub

    Private Sub chkFreeRecording_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFreeRecording.CheckedChanged
        If chkFreeRecording.Checked Then
            ' Unchecking chkRecordDiscussion here can run its handler, which unchecks and enables
            ' the file-area option. The two lines after it must stay last so that free recording
            ' ends with the file area checked and locked.
            chkRecordDiscussion.Checked = False
            chkAllowFileArea.Checked = True
            chkAllowFileArea.Enabled = False
        Else
            chkAllowFileArea.Checked = False
            chkAllowFileArea.Enabled = True
        End If
    End Sub

    Private Sub chkRecordDiscussion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRecordDiscussion.CheckedChanged
        If chkRecordDiscussion.Checked Then
            ' Unchecking chkFreeRecording can run its handler, which unchecks and enables the
            ' file-area option, so the lock set on the following lines has to come after it.
            chkFreeRecording.Checked = False
            chkAllowFileArea.Checked = False
            chkAllowFileArea.Enabled = False
        Else
            chkAllowFileArea.Checked = False
            chkAllowFileArea.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Makes one group containing every connected user. The size is set to the user count, so
    ''' MakeGroups computes count\count = 1 and that group becomes m_oCurrentGroup for late joiners.
    ''' With no users, the size becomes 2 and no group is made.
    ''' </summary>
    Private Sub rbAllStuds_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAllStuds.CheckedChanged
        If (rbAllStuds.Checked) Then
            Dim tmpSesStuds As New SortedList(Of String, clsUser)

            RemoveAllSTMGroups()


            tmpSesStuds = Me.Session.Controller.GetConnectedUsersInFixedOrder()
            UpdateGroupSizeInfo(tmpSesStuds.Count)
            MakeGroups(False, tmpSesStuds)

            Me.pnlFixedGroupSize.Visible = False
            EnablePanels(True)
        End If
    End Sub

    ''' <summary>
    ''' Only shows the size panel; existing groups stay in place until one of the grouping buttons
    ''' is used.
    ''' </summary>
    Private Sub rbFixedGroupSize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFixedGroupSize.CheckedChanged
        If (rbFixedGroupSize.Checked) Then
            Me.pnlFixedGroupSize.Visible = True
            EnablePanels(True)
        End If
    End Sub

#End Region

#Region " Custom Event Handlers "

    ''' <summary>
    ''' From Unknown or Stopped, the three checks run in order and stop at the first failure, so the
    ''' missing-groups warning appears only once students and the audio source are ready. From
    ''' Pause, active calls are ended before the activity continues.
    ''' </summary>
    Private Sub btnStartActivity_ButtonMouseClick(ByVal iSender As Object) Handles btnStartActivity.ButtonMouseClick
        Select Case Session.State

            Case Enums.SessionStates.Unknown, Enums.SessionStates.Stopped

                If IsStudentsInSession() AndAlso IsAudioSourceReady() AndAlso IsGroupsFormed() Then
                    Session.State = Enums.SessionStates.InSession
                End If

            Case Enums.SessionStates.InSession

                Session.State = Enums.SessionStates.Pause

            Case Enums.SessionStates.Pause

                EndActiveCalls()
                Session.State = Enums.SessionStates.InSession
        End Select
    End Sub

    Private Sub btnEndActivity_ButtonMouseClick(ByVal iSender As Object) Handles btnEndActivity.ButtonMouseClick
        ' Stopping triggers unlocking and, when recording was on, the collect window in
        ' SessionStateChanged.
        Session.State = Enums.SessionStates.Stopped
    End Sub

#End Region

End Class
