''' <summary>
''' The bar below the classroom: for each action a button for the whole class (All) and one for
''' the active session, the follow-status gauges, the feedback and poll buttons and the volume
''' slider. The buttons show as pressed while their action runs.
''' </summary>
Partial Public Class clsClassroomControlsView

    Private Const BUTTON_GAP As Integer = 4

    Friend Property Model As clsClassroomControlsModel
        Get
            Return m_oModel
        End Get
        Set(ByVal value As clsClassroomControlsModel)
            m_oModel = value
        End Set
    End Property

    ''' <summary>Whether the students' voice insert is locked for the whole class.</summary>
    Friend Property IsVoiceInsertLocked As Boolean
        Get
            Return is_voice_insert_locked
        End Get
        Set(ByVal value As Boolean)
            is_voice_insert_locked = value
            If value Then
                MySTM.SetClassroomProperty(STM.Names.Workstation.LockVoiceInsert._Path, True, True, True)
            Else
                MySTM.RemoveClassroomProperty(STM.Names.Workstation.LockVoiceInsert._Path)
            End If
        End Set
    End Property

    Private ReadOnly Property AllButtons As CmdButton.CmdButton()
        Get
            Return New CmdButton.CmdButton() {btnAllCall, btnAllPCControls, btnAllScreenControls, btnAllHomeWork, btnAllWebBrowser, btnAllMessages, btnAllChat, btnAllTimer, btnAllWhiteBoard}
        End Get
    End Property

    Private ReadOnly Property SessionButtons As CmdButton.CmdButton()
        Get
            Return New CmdButton.CmdButton() {btnSessionCall, btnSessionPCControls, btnSessionScreenControls, btnSessionHomeWork, btnSessionWebBrowser, btnSessionMessages, btnSessionChat, btnSessionTimer, btnSessionWhiteBoard}
        End Get
    End Property

    ''' <summary>
    ''' Lays the bar out on the main window between the classroom and the status line: the All
    ''' buttons above the Session buttons, then feedback and poll; the gauges and volume below.
    ''' </summary>
    Friend Sub Initialize()
        With picBG
            .BackColor = BRAND.APPBG_COLOR
            .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        End With
        PlaceBar()
        AddHandler APPMODEL.ClassRoomBordersChanged, AddressOf PlaceBar
        APPVIEW.Controls.Add(picBG)
        picBG.BringToFront()

        Dim iLeft As Integer = BUTTON_GAP
        Dim oAll As CmdButton.CmdButton() = AllButtons
        Dim oSes As CmdButton.CmdButton() = SessionButtons
        For i As Integer = 0 To oAll.Length - 1
            For Each btn As CmdButton.CmdButton In New CmdButton.CmdButton() {oAll(i), oSes(i)}
                btn.ButtonImageList = BRAND.ilstButton75_20
                btn.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
                btn.Enabled = False
                picBG.Controls.Add(btn)
            Next
            oAll(i).Location = New Point(iLeft, BUTTON_GAP)
            oSes(i).Location = New Point(iLeft, oAll(i).Bottom + BUTTON_GAP)
            iLeft = oAll(i).Right + BUTTON_GAP
        Next
        For Each btn As CmdButton.CmdButton In New CmdButton.CmdButton() {btnStudFeedback, btnPollQuery}
            btn.ButtonImageList = BRAND.ilstButton75_20
            btn.Enabled = False
            picBG.Controls.Add(btn)
        Next
        btnStudFeedback.Location = New Point(iLeft + BUTTON_GAP, BUTTON_GAP)
        btnPollQuery.Location = New Point(btnStudFeedback.Left, btnStudFeedback.Bottom + BUTTON_GAP)

        ' The gauges and the volume lie in a second row below the buttons, inside the bar.
        iLeft = BUTTON_GAP
        Dim iTop As Integer = btnPollQuery.Bottom + 2 * BUTTON_GAP
        For Each lbl As Label() In New Label()() {New Label() {lblFollowIdleBG, lblFollowIdle, lblFollowIdlePercent}, New Label() {lblFollowConfusedBG, lblFollowConfused, lblFollowConfusedPercent}, New Label() {lblFollowLostBG, lblFollowLost, lblFollowLostPercent}}
            lbl(0).SetBounds(iLeft, iTop, 60, 14)
            lbl(0).BackColor = Color.White
            lbl(1).SetBounds(iLeft, iTop, 0, 14)
            lbl(2).SetBounds(iLeft + 64, iTop, 40, 14)
            picBG.Controls.AddRange(New Control() {lbl(2), lbl(1), lbl(0)})
            lbl(1).BringToFront()
            iTop += 16
        Next
        lblFollowIdle.BackColor = Color.LightGreen
        lblFollowConfused.BackColor = Color.Gold
        lblFollowLost.BackColor = Color.IndianRed
        iLeft += 110

        With picVolumeBG
            .SetBounds(iLeft, btnPollQuery.Bottom + 2 * BUTTON_GAP, 120, 48)
            .BackColor = Color.Transparent
        End With
        picBG.Controls.Add(picVolumeBG)
        lblVolScale.SetBounds(20, 4, 90, 6)
        lblVolScale.BackColor = Color.Gray
        picVolSlider.SetBounds(20, 0, 8, 14)
        picVolSlider.BackColor = BRAND.CurrentBrand.ForeGroundColor
        picMute.SetBounds(0, 0, 16, 16)
        picSpeaker.SetBounds(0, 20, 16, 16)
        lblAudioStatus.SetBounds(20, 20, 100, 14)
        lblSpeakerLevel.SetBounds(20, 36, 50, 14)
        lblMicLevel.SetBounds(70, 36, 50, 14)
        picVolumeBG.Controls.AddRange(New Control() {picVolSlider, lblVolScale, picMute, picSpeaker, lblAudioStatus, lblSpeakerLevel, lblMicLevel})
        picVolSlider.BringToFront()

        tmrAudioLevel.Interval = 200
        tmrAudioButtonDisable.Interval = 1000
        tmrThumbNailStartDelay.Interval = 1000
        tmrWhiteBoardStartDelay.Interval = 2000
        tmrWebBrowserStartDelay.Interval = 2000

        DisableAudio(APPMODEL.AudioMode = BrandPridelio.TutorCommon.AudioModeType.InputOnly)
        DisableMixer(MySTM.MixerDisabled)
        ModuleInfoChanged()
        CultureChanged()
        picBG.Visible = True
    End Sub

    ''' <summary>
    ''' The bar lies between the classroom and the status line wherever the window's layout puts
    ''' them, also when the window is laid out after the bar was made.
    ''' </summary>
    Private Sub PlaceBar()
        Dim oBorders As clsRectangleArea = APPMODEL.ClassRoomBorders
        picBG.SetBounds(oBorders.Left, oBorders.Bottom + 2, oBorders.Right - oBorders.Left, APPVIEW.lblAppStatus.Top - oBorders.Bottom - 4)
    End Sub

    Friend Sub CultureChanged()
        Dim sTexts As String() = {"Call", "PC", "Screen", "Homework", "Web", "Messages", "Chat", "Timer", "Whiteboard"}
        Dim sKeys As String() = {"CALL", "PCCONTROLS", "SCREENCONTROLS", "HOMEWORK", "WEBBROWSER", "MESSAGES", "CHAT", "TIMER", "WHITEBOARD"}
        For i As Integer = 0 To sKeys.Length - 1
            Dim sText As String = LOCAL.Text("CROOM_BTN_" & sKeys(i), sTexts(i))
            AllButtons(i).ButtonText = sText
            SessionButtons(i).ButtonText = sText
            ttip.SetToolTip(AllButtons(i), LOCAL.Text("CROOM_TTIP_ALL", "All students") & ": " & sText)
            ttip.SetToolTip(SessionButtons(i), LOCAL.Text("CROOM_TTIP_SESSION", "Active session") & ": " & sText)
        Next
        btnStudFeedback.ButtonText = LOCAL.Text("CROOM_BTN_FEEDBACK", "Feedback")
        btnPollQuery.ButtonText = LOCAL.Text("CROOM_BTN_POLL", "Poll")
        ttip.SetToolTip(lblFollowIdle, LOCAL.Text("CROOM_TTIP_FOLLOW_IDLE", "Students following"))
        ttip.SetToolTip(lblFollowConfused, LOCAL.Text("CROOM_TTIP_FOLLOW_CONFUSED", "Confused students"))
        ttip.SetToolTip(lblFollowLost, LOCAL.Text("CROOM_TTIP_FOLLOW_LOST", "Lost students"))
        UserFollowingStatusChanged()
    End Sub

    ''' <summary>The buttons act only while the classroom is connected.</summary>
    Friend Sub ConnectionChanged(ByVal bConnected As Boolean)
        For Each btn As CmdButton.CmdButton In AllButtons.Concat(SessionButtons)
            btn.Enabled = bConnected
        Next
        btnStudFeedback.Enabled = bConnected
        btnPollQuery.Enabled = bConnected
        ModuleInfoChanged()
    End Sub

    ''' <summary>Buttons of unlicensed modules are hidden.</summary>
    Friend Sub ModuleInfoChanged()
        btnAllWhiteBoard.Visible = APPMODEL.WhiteboardEnabled
        btnSessionWhiteBoard.Visible = APPMODEL.WhiteboardEnabled
        btnAllHomeWork.Visible = APPMODEL.HomeWorkEnabled
        btnSessionHomeWork.Visible = APPMODEL.HomeWorkEnabled
    End Sub

    ''' <summary>A session changed its activity: the Session buttons follow the active session.</summary>
    Friend Sub ActivityChanged(ByVal oActivity As clsActivity)
        If APPMODEL.ActiveSession Is Nothing Then Return
        SetDown(btnSessionCall, APPMODEL.ActiveSession.is_session_call())
        WhiteboardChanged()
        StreamChanged()
    End Sub

    ''' <summary>The gauges show the shares of idle, confused and lost students.</summary>
    Friend Sub UserFollowingStatusChanged()
        Dim iIdle, iConfused, iLost As Integer
        If APPMODEL.Controller IsNot Nothing Then APPMODEL.Controller.GetFollowingStatusCounts(iIdle, iConfused, iLost)
        Dim iTotal As Integer = Math.Max(1, iIdle + iConfused + iLost)
        For Each oGauge As Object() In New Object()() {New Object() {lblFollowIdle, lblFollowIdleBG, lblFollowIdlePercent, iIdle}, New Object() {lblFollowConfused, lblFollowConfusedBG, lblFollowConfusedPercent, iConfused}, New Object() {lblFollowLost, lblFollowLostBG, lblFollowLostPercent, iLost}}
            Dim iPercent As Integer = CInt(CInt(oGauge(3)) * 100 / iTotal)
            CType(oGauge(0), Label).Width = CInt(CType(oGauge(1), Label).Width * iPercent / 100)
            CType(oGauge(2), Label).Text = iPercent.ToString & " %"
        Next
    End Sub

    Friend Sub WhiteboardChanged()
        SetDown(btnAllWhiteBoard, APPMODEL.Controller.IsAnySessionWhiteBoard())
        If APPMODEL.ActiveSession IsNot Nothing Then SetDown(btnSessionWhiteBoard, APPMODEL.ActiveSession.is_whiteboard())
    End Sub

    Friend Sub StreamChanged()
        m_bWaitingForStream = False
        If APPMODEL.ActiveSession IsNot Nothing Then SetDown(btnSessionScreenControls, APPMODEL.ActiveSession.is_video_streaming() Or APPMODEL.ActiveSession.is_screen_receiver())
    End Sub

    ''' <summary>The video stream could not start: its buttons come up again.</summary>
    Friend Sub StreamHardFailed()
        m_bWaitingForStream = False
        SetDown(btnAllScreenControls, False)
        SetDown(btnSessionScreenControls, False)
        CloseWaitMessage()
        APPVIEW.AppStatusWriteRed(LOCAL.Text("CROOM_STATUS_STREAM_FAILED", "Video stream failed"), True)
    End Sub

    Friend Sub VideoStreamWindowVisibilityChanged()
        StreamChanged()
    End Sub

    ''' <summary>
    ''' An external program (whiteboard, web browser) started or stopped in a session, or in the
    ''' whole class when oSes is Nothing.
    ''' </summary>
    Friend Sub ExternalAppChanged(ByVal oSes As clsSession, ByVal sName As String, ByVal bStarted As Boolean)
        If oSes Is Nothing Then
            SetDown(btnAllWebBrowser, bStarted)
        ElseIf oSes Is APPMODEL.ActiveSession Then
            SetDown(btnSessionWebBrowser, bStarted)
        End If
    End Sub

    ''' <summary>With all audios off the call buttons cannot be used.</summary>
    Friend Sub DisableAudio(ByVal bDisable As Boolean)
        btnAllCall.Visible = Not bDisable
        btnSessionCall.Visible = Not bDisable
        lblAudioStatus.ForeColor = CType(IIf(bDisable, AUDIO_ALL_AUDIOS_OFF_COLOR, AUDIO_ON_COLOR), Color)
        lblAudioStatus.Text = CStr(IIf(bDisable, LOCAL.Text("CROOM_AUDIO_OFF", "Audios disabled"), ""))
    End Sub

    Friend Sub DisableMixer(ByVal bDisable As Boolean)
        picVolSlider.Enabled = Not bDisable
        picMute.Enabled = Not bDisable
        lblVolScale.BackColor = CType(IIf(bDisable, AUDIO_OFF_COLOR, Color.Gray), Color)
    End Sub

    Private Sub SetDown(ByVal btn As CmdButton.CmdButton, ByVal bDown As Boolean)
        btn.ButtonState = CType(IIf(bDown, CmdButton.CmdButton.ButtonStateType.CBS_Down, CmdButton.CmdButton.ButtonStateType.CBS_Normal), CmdButton.CmdButton.ButtonStateType)
        btn.ButtonRefresh()
    End Sub

    Public Sub Dispose()
        tmrAudioLevel.Dispose()
        tmrAudioButtonDisable.Dispose()
        tmrThumbNailStartDelay.Dispose()
        tmrWhiteBoardStartDelay.Dispose()
        tmrWebBrowserStartDelay.Dispose()
        RemoveHandler APPMODEL.ClassRoomBordersChanged, AddressOf PlaceBar
        If picBG.Parent IsNot Nothing Then picBG.Parent.Controls.Remove(picBG)
        picBG.Dispose()
        m_oModel = Nothing
    End Sub

End Class
