Imports BrandPridelio.TutorCommon
Imports GUICommon

''' <summary>
''' The handlers of the classroom controls bar: each All button acts on the whole classroom and
''' each Session button on the active session; the volume slider and mute set the tutor's output
''' volume; the start delays let the students' screens settle before thumbnails, whiteboard or
''' browser start.
''' </summary>
Partial Public Class clsClassroomControlsView

    Private Const VOLUME_MAX As Integer = 100
    Private ReadOnly m_colDelayedTarget As New Dictionary(Of Timer, Object)
    Private ReadOnly m_colDelayedStart As New Dictionary(Of Timer, Boolean)
    Private m_iVolumeBeforeMute As Integer = VOLUME_MAX

    ''' <summary>
    ''' The classroom for an All button, the active session for a Session button.
    ''' </summary>
    Private Shared Function ControlsTarget(ByVal bAll As Boolean) As Object
        If bAll Then Return MySTM.Classroom
        Return APPMODEL.ActiveSession
    End Function

    ''' <summary>
    ''' A dialog opened from the bar appears above the button that opened it.
    ''' </summary>
    Private Shared Function LocationAbove(ByVal btn As Control) As Point
        Dim p As Point = btn.PointToScreen(Point.Empty)
        Return New Point(p.X, Math.Max(0, p.Y - 300))
    End Function

#Region "Call"

    ''' <summary>
    ''' The tutor speaks to the whole class; a second click ends it.
    ''' </summary>
    Private Sub btnAllCall_ButtonMouseClick(ByVal sender As Object) Handles btnAllCall.ButtonMouseClick
        Dim bOn As Boolean = Not MySTM.is_all_call
        If bOn AndAlso Not APPMODEL.Controller.IsSessionCallPossible() Then Return
        MySTM.AllCall(bOn)
        DisableAudioButtonsForAWhile()
    End Sub

    ''' <summary>
    ''' The tutor speaks to the active session; a second click ends it.
    ''' </summary>
    Private Sub btnSessionCall_ButtonMouseClick(ByVal sender As Object) Handles btnSessionCall.ButtonMouseClick
        Dim bOn As Boolean = Not APPMODEL.ActiveSession.is_session_call
        If bOn AndAlso Not APPMODEL.Controller.IsSessionCallPossible() Then Return
        MySTM.SessionCall(APPMODEL.ActiveSession, bOn)
        DisableAudioButtonsForAWhile()
    End Sub

    ''' <summary>
    ''' The call buttons rest until the state manager has switched the audio.
    ''' </summary>
    Private Sub DisableAudioButtonsForAWhile()
        btnAllCall.Enabled = False
        btnSessionCall.Enabled = False
        tmrAudioButtonDisable.Enabled = True
    End Sub

    Private Sub tmrAudioButtonDisable_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAudioButtonDisable.Tick
        tmrAudioButtonDisable.Enabled = False
        btnAllCall.Enabled = True
        btnSessionCall.Enabled = True
    End Sub

#End Region

#Region "Dialogs"

    Private Sub btnChat_ButtonMouseClick(ByVal sender As Object) Handles btnAllChat.ButtonMouseClick, btnSessionChat.ButtonMouseClick
        APPMODEL.ChatGroup = ControlsTarget(sender Is btnAllChat)
    End Sub

    Private Sub btnHomeWork_ButtonMouseClick(ByVal sender As Object) Handles btnAllHomeWork.ButtonMouseClick, btnSessionHomeWork.ButtonMouseClick
        APPMODEL.HomeWorkTarget = ControlsTarget(sender Is btnAllHomeWork)
    End Sub

    Private Sub btnMessages_ButtonMouseClick(ByVal sender As Object) Handles btnAllMessages.ButtonMouseClick, btnSessionMessages.ButtonMouseClick
        APPMODEL.MessageSendViewLocation = LocationAbove(CType(sender, Control))
        APPMODEL.MessageReceiver = ControlsTarget(sender Is btnAllMessages)
    End Sub

    ''' <summary>
    ''' Shutdown, restart, log off and locks of the students' computers.
    ''' </summary>
    Private Sub btnPCControls_ButtonMouseClick(ByVal sender As Object) Handles btnAllPCControls.ButtonMouseClick, btnSessionPCControls.ButtonMouseClick
        APPMODEL.ShutDownTargetViewLocation = LocationAbove(CType(sender, Control))
        APPMODEL.ShutDownTarget = ControlsTarget(sender Is btnAllPCControls)
    End Sub

    ''' <summary>
    ''' The activity timer of the active session, or of every session, drops down above the
    ''' button.
    ''' </summary>
    Private Sub btnTimer_ButtonMouseClick(ByVal sender As Object) Handles btnAllTimer.ButtonMouseClick, btnSessionTimer.ButtonMouseClick
        Dim dd As New ToolStripDropDown
        If sender Is btnAllTimer Then
            For Each oSes As clsSession In APPMODEL.Sessions.Values
                dd.Items.Add(New toolStripTimerView(oSes.SessionTimer.View))
            Next
        Else
            dd.Items.Add(New toolStripTimerView(APPMODEL.ActiveSession.SessionTimer.View))
        End If
        Dim btn As Control = CType(sender, Control)
        dd.Show(btn, New Point(0, -dd.PreferredSize.Height))
    End Sub

    Private Sub btnPollQuery_ButtonMouseClick(ByVal sender As Object) Handles btnPollQuery.ButtonMouseClick
        ' The poll runs while the tutor's workstation holds the PollQuery state, which the
        ' students inherit; ending remote functions removes it too.
        If MYWORKSTATION.GetSTMProperty("PollQuery") Is Nothing Then
            MYWORKSTATION.SetSTMProperty("PollQuery", True, True, True)
        Else
            MYWORKSTATION.RemoveSTMProperty("PollQuery", True)
        End If
    End Sub

    ''' <summary>
    ''' Switches the students' feedback on their following (idle, confused, lost) on or off.
    ''' </summary>
    Private Sub btnStudFeedback_ButtonMouseClick(ByVal sender As Object) Handles btnStudFeedback.ButtonMouseClick
        APPMODEL.FeedbackEnabled = Not APPMODEL.FeedbackEnabled
    End Sub

#End Region

#Region "Screens, whiteboard and browser"

    ''' <summary>
    ''' Thumbnails of the students' screens in the classroom, switched on or off.
    ''' </summary>
    Private Sub btnScreenControls_ButtonMouseClick(ByVal sender As Object) Handles btnAllScreenControls.ButtonMouseClick, btnSessionScreenControls.ButtonMouseClick
        If sender Is btnAllScreenControls Then
            StartDelayed(tmrThumbNailStartDelay, APPMODEL, Not APPMODEL.ThumbNailView)
        Else
            StartDelayed(tmrThumbNailStartDelay, APPMODEL.ActiveSession, Not APPMODEL.ActiveSession.ThumbNailView)
        End If
    End Sub

    Private Sub btnWhiteBoard_ButtonMouseClick(ByVal sender As Object) Handles btnAllWhiteBoard.ButtonMouseClick, btnSessionWhiteBoard.ButtonMouseClick
        If sender Is btnAllWhiteBoard Then
            StartDelayed(tmrWhiteBoardStartDelay, MySTM.Classroom, Not APPMODEL.Controller.IsAnySessionWhiteBoard)
        Else
            StartDelayed(tmrWhiteBoardStartDelay, APPMODEL.ActiveSession, Not APPMODEL.ActiveSession.is_whiteboard)
        End If
    End Sub

    Private Sub btnWebBrowser_ButtonMouseClick(ByVal sender As Object) Handles btnAllWebBrowser.ButtonMouseClick, btnSessionWebBrowser.ButtonMouseClick
        If sender Is btnAllWebBrowser Then
            StartDelayed(tmrWebBrowserStartDelay, MySTM.Classroom, Not APPMODEL.Controller.IsAnySessionExternalApp(etUtilType.BROWSER))
        Else
            StartDelayed(tmrWebBrowserStartDelay, APPMODEL.ActiveSession, Not APPMODEL.ActiveSession.is_externalapp(etUtilType.BROWSER))
        End If
    End Sub

    Private Sub StartDelayed(ByVal tmr As Timer, ByVal oTarget As Object, ByVal bStart As Boolean)
        m_colDelayedTarget(tmr) = oTarget
        m_colDelayedStart(tmr) = bStart
        tmr.Enabled = True
    End Sub

    Private Sub tmrThumbNailStartDelay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrThumbNailStartDelay.Tick
        tmrThumbNailStartDelay.Enabled = False
        Dim oTarget As Object = m_colDelayedTarget(tmrThumbNailStartDelay), bStart As Boolean = m_colDelayedStart(tmrThumbNailStartDelay)
        is_thumbnail = bStart
        ' The students send their thumbnails to the tutor while it shows them.
        If oTarget Is APPMODEL Then
            MySTM.ThumbNail(MySTM.Classroom, MYWORKSTATION, bStart)
            APPMODEL.ThumbNailView = bStart
        Else
            MySTM.ThumbNail(oTarget, MYWORKSTATION, bStart)
            CType(oTarget, clsSession).ThumbNailView = bStart
        End If
    End Sub

    Private Sub tmrWhiteBoardStartDelay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrWhiteBoardStartDelay.Tick
        tmrWhiteBoardStartDelay.Enabled = False
        Dim oTarget As Object = m_colDelayedTarget(tmrWhiteBoardStartDelay), bStart As Boolean = m_colDelayedStart(tmrWhiteBoardStartDelay)
        If bStart AndAlso oTarget Is MySTM.Classroom Then
            ' The whole class is every session, as IsAnySessionWhiteBoard and
            ' CloseAnySessionWhiteBoard see it.
            For Each oSes As clsSession In APPMODEL.Sessions.Values
                If Not oSes.is_whiteboard Then MySTM.WhiteBoardStart(oSes)
            Next
        ElseIf bStart Then
            MySTM.WhiteBoardStart(oTarget)
        ElseIf oTarget Is MySTM.Classroom Then
            APPMODEL.Controller.CloseAnySessionWhiteBoard()
        Else
            MySTM.WhiteBoardStop(oTarget)
        End If
    End Sub

    Private Sub tmrWebBrowserStartDelay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrWebBrowserStartDelay.Tick
        tmrWebBrowserStartDelay.Enabled = False
        Dim oTarget As Object = m_colDelayedTarget(tmrWebBrowserStartDelay), bStart As Boolean = m_colDelayedStart(tmrWebBrowserStartDelay)
        If oTarget Is MySTM.Classroom Then
            For Each oSes As clsSession In APPMODEL.Sessions.Values
                If oSes.is_externalapp(etUtilType.BROWSER) <> bStart Then MySTM.Browser(oSes, bStart)
            Next
        Else
            MySTM.Browser(oTarget, bStart)
        End If
    End Sub

#End Region

#Region "Volume and audio level"

    ''' <summary>
    ''' The tutor's output volume, 0 to 100, asked from the mixer.
    ''' </summary>
    Private Sub SetVolume(ByVal iVolume As Integer)
        iVolume = Math.Max(0, Math.Min(VOLUME_MAX, iVolume))
        MySTM.MixerPlaybackVolume = iVolume
        PlaceVolSlider(iVolume)
    End Sub

    Private Sub PlaceVolSlider(ByVal iVolume As Integer)
        Dim iRange As Integer = Math.Max(1, lblVolScale.Width - picVolSlider.Width)
        picVolSlider.Left = lblVolScale.Left + CInt(iRange * iVolume / VOLUME_MAX)
    End Sub

    Private Function VolumeAt(ByVal iSliderLeft As Integer) As Integer
        Dim iRange As Integer = Math.Max(1, lblVolScale.Width - picVolSlider.Width)
        Return CInt((iSliderLeft - lblVolScale.Left) * VOLUME_MAX / iRange)
    End Function

    ''' <summary>
    ''' A click on the scale moves the slider there.
    ''' </summary>
    Private Sub lblVolScale_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblVolScale.MouseDown
        If e.Button <> MouseButtons.Left Then Return
        m_bMixerVolumeMuted = False
        SetVolume(VolumeAt(lblVolScale.Left + e.X - picVolSlider.Width \ 2))
    End Sub

    Private Sub picVolSlider_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picVolSlider.MouseDown
        If e.Button = MouseButtons.Left Then m_iVolSliderOffset = e.X
    End Sub

    Private Sub picVolSlider_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picVolSlider.MouseMove
        picVolSlider.Cursor = Cursors.Hand
        If e.Button <> MouseButtons.Left Then Return
        Dim iLeft As Integer = picVolSlider.Left + e.X - m_iVolSliderOffset
        picVolSlider.Left = Math.Max(lblVolScale.Left, Math.Min(lblVolScale.Right - picVolSlider.Width, iLeft))
    End Sub

    Private Sub picVolSlider_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picVolSlider.MouseUp
        If e.Button <> MouseButtons.Left Then Return
        m_bMixerVolumeMuted = False
        SetVolume(VolumeAt(picVolSlider.Left))
    End Sub

    Private Sub picVolSlider_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picVolSlider.MouseLeave
        picVolSlider.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Mute sets the volume to 0 and keeps the volume before it, which unmuting restores.
    ''' </summary>
    Private Sub picMute_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMute.MouseUp
        If e.Button <> MouseButtons.Left Then Return
        If m_bMixerVolumeMuted Then
            m_bMixerVolumeMuted = False
            SetVolume(m_iVolumeBeforeMute)
        Else
            m_iVolumeBeforeMute = VolumeAt(picVolSlider.Left)
            m_bMixerVolumeMuted = True
            SetVolume(0)
        End If
        ShowMuteImage(True)
    End Sub

    Private Sub picMute_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picMute.MouseMove
        picMute.Cursor = Cursors.Hand
        ShowMuteImage(True)
    End Sub

    Private Sub picMute_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMute.MouseLeave
        picMute.Cursor = Cursors.Default
        ShowMuteImage(False)
    End Sub

    Private Sub picMute_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMute.Resize
        picMute.Invalidate()
    End Sub

    ''' <summary>
    ''' The mute images: 0 on, 1 on under the mouse, 2 muted, 3 muted under the mouse.
    ''' </summary>
    Private Sub ShowMuteImage(ByVal bHover As Boolean)
        Dim i As Integer = If(m_bMixerVolumeMuted, 2, 0) + If(bHover, 1, 0)
        If BRAND.ilstMute IsNot Nothing AndAlso i < BRAND.ilstMute.Images.Count Then picMute.Image = BRAND.ilstMute.Images(i)
    End Sub

    ''' <summary>
    ''' The state manager's latest microphone and speaker levels, shown at the next level tick.
    ''' </summary>
    Friend Sub AudioLevelChanged(ByVal iMicLevel As Integer, ByVal iSpeakerLevel As Integer)
        m_iMicLevel = iMicLevel
        m_iSpeakerLevel = iSpeakerLevel
    End Sub

    ''' <summary>
    ''' The mixer's new output volume, 0 to 100, moves the slider.
    ''' </summary>
    Friend Sub MixerVolumeChanged(ByVal oVolume As Object)
        If oVolume IsNot Nothing AndAlso IsNumeric(oVolume) Then PlaceVolSlider(Math.Max(0, Math.Min(VOLUME_MAX, CInt(oVolume))))
    End Sub

    Private Sub tmrAudioLevel_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAudioLevel.Tick
        lblSpeakerLevel.Text = Math.Max(0, Math.Min(VOLUME_MAX, m_iSpeakerLevel)).ToString & " %"
        lblMicLevel.Text = Math.Max(0, Math.Min(VOLUME_MAX, m_iMicLevel)).ToString & " %"
    End Sub

#End Region

    ''' <summary>
    ''' The Session call button shows pressed while students are picked to talk to.
    ''' </summary>
    Private Sub m_oModel_StudentSelectionStateChanged() Handles m_oModel.StudentSelectionStateChanged
        btnSessionCall.ButtonState = If(m_oModel.StudentSelectionState = StudSelectionState.Talking, CmdButton.CmdButton.ButtonStateType.bsDown, CmdButton.CmdButton.ButtonStateType.bsUp)
        btnSessionCall.ButtonRefresh()
    End Sub

End Class
