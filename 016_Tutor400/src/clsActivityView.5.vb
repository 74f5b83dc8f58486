Imports GUICommon.Enums
Imports Pridelio.Speech

''' <summary>
''' The activity panel of a session: it hangs below the session's activity list, shows the media
''' source, the Start and End buttons and the lines between them, and follows the session's
''' state, audio source and student selection. The derived views add their own controls between
''' ActivityAreaTop and the bottom line.
''' </summary>
Partial Public MustInherit Class clsActivityView

    ''' <summary>Left margin of the labels and boxes in the panel.</summary>
    Protected Const LabelLeft As Integer = 10
    ''' <summary>Where the derived views start placing their own controls.</summary>
    Protected ActivityAreaTop As Integer

    Protected WithEvents btnEndActivity As CmdButton.CmdButton
    Friend lblMediaSourceCaption As Label
    Friend lblTopline1 As Label
    Friend lblTopline2 As Label
    Friend lblBottomLine1 As Label
    Friend lblBottomLine2 As Label

    Private WithEvents m_oSession As clsSession
    Private m_oModel As clsActivity

    ''' <summary>Set by a derived view that does not allow its activity to pause.</summary>
    Protected PauseDenied As Boolean
    ''' <summary>Set when the teacher refused to clear the old recording; the player stays open.</summary>
    Friend Property ClearingOldFileDenied As Boolean
        Get
            Return m_bClearingOldFileDenied
        End Get
        Set(ByVal value As Boolean)
            m_bClearingOldFileDenied = value
        End Set
    End Property

#Region " Session and activity "

    ''' <summary>
    ''' The session shown; its state, audio source and student selection reach the view through
    ''' the overridable hooks.
    ''' </summary>
    Friend Property Session As clsSession
        Get
            Return m_oSession
        End Get
        Set(ByVal value As clsSession)
            m_oSession = value
        End Set
    End Property

    Friend Property Model As clsActivity
        Get
            Return m_oModel
        End Get
        Set(ByVal value As clsActivity)
            m_oModel = value
        End Set
    End Property

    Friend ReadOnly Property ActivityType As Integer
        Get
            Return m_oModel.Type
        End Get
    End Property

    Friend ReadOnly Property ActivityTimer As clsActivityTimer
        Get
            Return Session.SessionTimer
        End Get
    End Property

    ''' <summary>True when the audio source reaches the students over the voice channel.</summary>
    Protected ReadOnly Property IsAudioSourceSentThroughVoipTube As Boolean
        Get
            Return Session.AudioSource IsNot Nothing AndAlso Session.AudioSource.VoipSource
        End Get
    End Property

    ''' <summary>Set while the Start button's release is handled.</summary>
    Private m_bStartClicked As Boolean

    ''' <summary>
    ''' A state set by the Start button's click reaches the view as the state manager's answer does,
    ''' once the click's own lines have run (they disable Start until the state handler sets it).
    ''' </summary>
    Private Sub m_oSession_StateChanged(ByVal iState As SessionStates) Handles m_oSession.StateChanged
        If m_bStartClicked Then picActBG.BeginInvoke(New Action(Of SessionStates)(AddressOf SessionStateChanged), iState) Else SessionStateChanged(iState)
    End Sub

    Private Sub btnStartActivity_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnStartActivity.MouseUp
        m_bStartClicked = True
        picActBG.BeginInvoke(New Action(Sub() m_bStartClicked = False))
    End Sub

    Private Sub m_oSession_AudioSourceChanged(ByVal oAudioSource As clsAudioSource) Handles m_oSession.AudioSourceChanged
        AudioSourceChanged()
    End Sub

    Private Sub m_oSession_SelectedStudentChanged() Handles m_oSession.SelectedStudentChanged
        SessionStudentSelected()
    End Sub

    Private Sub m_oSession_StudentSelectionStateChanged() Handles m_oSession.StudentSelectionStateChanged
        If Session.StudentSelectionState = BrandPridelio.TutorCommon.StudSelectionState.None Then StudentSelectionEnded()
    End Sub

    ''' <summary>
    ''' Sets the source flags that the state handling reads, and shows the source's name.
    ''' </summary>
    Friend Overridable Sub AudioSourceChanged()
        Dim oSource As clsAudioSource = Session.AudioSource
        Dim iID As Integer = If(oSource Is Nothing, AUDIOSOURCES.AUDIOSOURCETYPE_NONE, oSource.ID)
        is_voip_source = oSource IsNot Nothing AndAlso oSource.VoipSource
        is_mic_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR OrElse iID = AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT
        is_ext_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL
        is_cd_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_CD
        is_dvd_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_DVD
        is_file_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_FILE
        is_videostream_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM
        is_tutor_player_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER
        is_tutor_pc_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC
        is_tts_source = iID = AUDIOSOURCES.AUDIOSOURCETYPE_TTS
        If lblSelectedMedia IsNot Nothing AndAlso oSource IsNot Nothing Then lblSelectedMedia.Text = oSource.Name
        If btnTTSSettings IsNot Nothing Then btnTTSSettings.Visible = is_tts_source
        ' The player's controls stand in the panel only for a CD or DVD.
        If picMediaControlsBG IsNot Nothing Then
            If is_cd_source Or is_dvd_source Then picActBG.Controls.Add(picMediaControlsBG) Else picActBG.Controls.Remove(picMediaControlsBG)
            picMediaControlsBG.Visible = is_cd_source Or is_dvd_source
        End If
    End Sub

    ''' <summary>Hook for a view that follows the active session; the base does nothing.</summary>
    Friend Overridable Sub ActiveSessionChanged()
    End Sub

    ''' <summary>Stops what the tutor's own player plays for this activity.</summary>
    Friend Sub CloseOwnPlayerActivity()
        If m_bPreviewingFile Then
            MySTM.PlayerStop(False)
            m_bPreviewingFile = False
        End If
        If is_cd_source Or is_dvd_source Then CDPlayerStopCurrentTrack()
    End Sub

    ''' <summary>The session file reached the students' share: the media source is ready.</summary>
    Friend Overridable Sub FileCopiedToShare(ByVal oFLInfo As clsFileLaunchInfo)
        If lblSelectedMedia IsNot Nothing Then lblSelectedMedia.Text = oFLInfo.FileName
        CloseWaitMessage()
    End Sub

    Friend Overridable Sub FileCopyingExceptionRised(ByVal oFLInfo As clsFileLaunchInfo, ByVal sMessage As String)
        CloseWaitMessage()
        APPVIEW.AppStatusWriteRed(sMessage & "  " & oFLInfo.FileName, False)
    End Sub

#End Region

#Region " Panel "

    ''' <summary>
    ''' Builds the panel below the session's activity list: media source caption, list and
    ''' selected media, then the Start and End buttons at the bottom between two pairs of lines.
    ''' </summary>
    Public Overridable Sub Initialize()
        Dim cbo As ComboBox = Session.View.cboxActivities
        ttip = New ToolTip
        m_oSessionAudioFile = New clsFileLaunchInfo
        m_sCurrentTutorPlayerFile = ""
        picActBG = New PictureBox With {.BackColor = Color.Transparent, .Visible = True}
        Session.View.picSesBG.Controls.Add(picActBG)
        picActBG.Location = New Point(cbo.Left, cbo.Top + cbo.Height + 5)
        picActBG.Size = New Size(cbo.Width, Session.View.btnClearSession.Top - picActBG.Top - 10)

        lblTopline1 = AddLine(2)
        lblTopline2 = AddLine(4)
        lblMediaSourceCaption = AddLabel(LabelLeft, 10)
        cboxMediaSources = New ComboBoxEx With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(LabelLeft, lblMediaSourceCaption.Bottom + 2), .Width = picActBG.Width - 2 * LabelLeft, .Visible = Model.SourceCombo}
        picActBG.Controls.Add(cboxMediaSources)
        For Each oSource As clsAudioSource In Model.AudioSources.Values
            cboxMediaSources.Items.Add(oSource)
        Next
        AddHandler cboxMediaSources.SelectedIndexChanged, AddressOf cboxMediaSources_SelectedIndexChanged
        lblSelectedMedia = AddLabel(LabelLeft, cboxMediaSources.Bottom + 4)
        ' An activity without a source list shows no source.
        lblMediaSourceCaption.Visible = Model.SourceCombo
        lblSelectedMedia.Visible = Model.SourceCombo
        btnTTSSettings = AddButton(picActBG.Width - LabelLeft - BRAND.ilstButton75_20.ImageSize.Width, lblSelectedMedia.Bottom + 2)
        btnTTSSettings.Visible = False
        picMediaControlsBG = New PictureBox With {.Location = New Point(LabelLeft, lblSelectedMedia.Bottom + 2), .Size = New Size(picActBG.Width - 2 * LabelLeft, 24), .Visible = False}
        btnCDPlay = AddButton(0, 0)
        picMediaControlsBG.Controls.Add(btnCDPlay)
        lblCDTrack = New Label With {.AutoSize = True, .BackColor = Color.White, .Location = New Point(btnCDPlay.Right + 4, 4)}
        lblTrackDuration = New Label With {.AutoSize = True, .Location = New Point(lblCDTrack.Left + 40, 4)}
        picMediaControlsBG.Controls.Add(lblCDTrack)
        picMediaControlsBG.Controls.Add(lblTrackDuration)
        AddHandler lblCDTrack.Click, AddressOf lblCDTrack_Click
        AddHandler lblCDTrack.MouseMove, AddressOf lblCDTrack_MouseMove
        AddHandler lblCDTrack.MouseLeave, AddressOf lblCDTrack_MouseLeave
        AddHandler btnCDPlay.ButtonMouseClick, AddressOf btnCDPlay_ButtonMouseClick
        ActivityAreaTop = picMediaControlsBG.Bottom + 10

        btnStartActivity = AddButton(LabelLeft, picActBG.Height - BRAND.ilstButton75_20.ImageSize.Height - 8)
        btnEndActivity = AddButton(picActBG.Width - LabelLeft - BRAND.ilstButton75_20.ImageSize.Width, btnStartActivity.Top)
        btnStartActivity.Enabled = False
        btnEndActivity.Enabled = False
        lblBottomLine1 = AddLine(btnStartActivity.Top - 8)
        lblBottomLine2 = AddLine(btnStartActivity.Top - 6)

        tmrDisableActivityButtons = New Timer With {.Interval = 1000}
        AddHandler tmrDisableActivityButtons.Tick, AddressOf tmrDisableActivityButtons_Tick
        tmrTutorPlayerWatchDog = New Timer With {.Interval = 10000}
        AddHandler tmrTutorPlayerWatchDog.Tick, AddressOf tmrTutorPlayerWatchDog_Tick
        tmrShowActivityView = New Timer With {.Interval = 10, .Enabled = True}
        AddHandler tmrShowActivityView.Tick, AddressOf tmrShowActivityView_Tick
        AddHandler btnTTSSettings.ButtonMouseClick, AddressOf btnTTSSettings_ButtonMouseClick

        is_connection = APPMODEL.Connected
        AudioSourceChanged()
        If cboxMediaSources.Items.Count > 0 Then cboxMediaSources.SelectedIndex = 0
        CultureChanged()
    End Sub

    ''' <summary>Opens the text-to-speech settings with the model's last settings.</summary>
    Private Sub btnTTSSettings_ButtonMouseClick(ByVal sender As Object)
        If m_frmTTSSettings Is Nothing Then
            m_frmTTSSettings = New TTSSettings.frmTTSSettings(New TTSSettings.TTSSetting With {.Text = APPMODEL.TTSText, .Voice = APPMODEL.TTSVoice, .PlaybackRate = APPMODEL.TTSPlaybackRate, .Bookmarks = APPMODEL.TTSAutomaticBookmarks, .Subtitles = APPMODEL.TTSAutomaticSubtitles, .Beep = APPMODEL.TTSBeep, .Silence = APPMODEL.TTSSilence, .SilenceFactor = APPMODEL.TTSSilenceFactor})
            AddHandler m_frmTTSSettings.eSpeechGenerationRequest, AddressOf m_frmTTSSettings_eSpeechGenerationRequest
            AddHandler m_frmTTSSettings.eSettingsChanged, AddressOf m_frmTTSSettings_eSettingsChanged
        End If
        m_frmTTSSettings.Show(APPVIEW)
    End Sub

    Private Function AddLabel(ByVal iLeft As Integer, ByVal iTop As Integer) As Label
        Dim lbl As New Label With {.AutoSize = True, .BackColor = Color.Transparent, .Location = New Point(iLeft, iTop)}
        picActBG.Controls.Add(lbl)
        Return lbl
    End Function

    Private Function AddLine(ByVal iTop As Integer) As Label
        Dim lbl As New Label With {.AutoSize = False, .BackColor = BRAND.CurrentBrand.ForeGroundColor, .Bounds = New Rectangle(2, iTop, picActBG.Width - 4, 1)}
        picActBG.Controls.Add(lbl)
        Return lbl
    End Function

    Private Function AddButton(ByVal iLeft As Integer, ByVal iTop As Integer) As CmdButton.CmdButton
        Dim btn As New CmdButton.CmdButton With {.ButtonImageList = BRAND.ilstButton75_20, .Location = New Point(iLeft, iTop), .Visible = True}
        picActBG.Controls.Add(btn)
        Return btn
    End Function

    Private Sub cboxMediaSources_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If cboxMediaSources.SelectedItem IsNot Nothing AndAlso Session IsNot Nothing Then SourceSelected(CType(cboxMediaSources.SelectedItem, clsAudioSource))
    End Sub

    Friend Overridable Sub CultureChanged()
        lblMediaSourceCaption.Text = LOCAL.Text("ACT_MEDIASOURCE", "Media source")
        btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        btnTTSSettings.ButtonText = LOCAL.Text("ACT_BTN_TTS", "Settings")
        btnCDPlay.ButtonText = LOCAL.Text("ACT_BTN_PLAY", "Play")
        For Each oSource As clsAudioSource In cboxMediaSources.Items
            oSource.Name = LOCAL.Text(oSource.NameKey, oSource.Name)
        Next
        cboxMediaSources.Refresh()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        For Each tmr As Timer In New Timer() {tmrDisableActivityButtons, tmrShowActivityView, tmrTutorPlayerWatchDog}
            If tmr IsNot Nothing Then tmr.Dispose()
        Next
        If picActBG IsNot Nothing Then
            If picActBG.Parent IsNot Nothing Then picActBG.Parent.Controls.Remove(picActBG)
            picActBG.Dispose()
        End If
        If m_frmTTSSettings IsNot Nothing Then m_frmTTSSettings.Dispose()
        If picMediaControlsBG IsNot Nothing Then picMediaControlsBG.Dispose()
        m_oSession = Nothing
    End Sub

#End Region

#Region " CD and DVD player "

    Friend Sub CDControlsEnable(ByVal bEnable As Boolean)
        picMediaControlsBG.Enabled = bEnable
    End Sub

    Friend Sub CDPlayerPlayCurrentTrack()
        If is_dvd_source Then
            MySTM.DVDPlayerPlay()
        Else
            MySTM.CDPlayerSetCurrentTrack(m_oCurrentCDTrack)
        End If
        btnCDPlay.Tag = STM.STMCOMMAND.CDS_CD_PLAY_TRACK
    End Sub

    Friend Sub CDPlayerPauseCurrentTrack()
        If is_dvd_source Then MySTM.DVDPlayerPause()
        btnCDPlay.Tag = STM.STMCOMMAND.CDS_STATE_PLAY
    End Sub

    Friend Sub CDPlayerStopCurrentTrack()
        If is_dvd_source Then MySTM.DVDPlayerStop()
        btnCDPlay.Tag = Nothing
    End Sub

    Private Sub btnCDPlay_ButtonMouseClick(ByVal sender As Object)
        If Val(btnCDPlay.Tag) = STM.STMCOMMAND.CDS_CD_PLAY_TRACK Then CDPlayerPauseCurrentTrack() Else CDPlayerPlayCurrentTrack()
    End Sub

    ''' <summary>The player reports the current track, its place and length.</summary>
    Friend Sub CDPlayerTrackInfoChanged(ByVal oTrack As clsCDTrack)
        m_oCurrentCDTrack = oTrack
        m_iTrackCount = oTrack.TotalTracks
        is_cdtrack_selected = oTrack.Number > 0
        lblCDTrack.Text = oTrack.Number.ToString & "/" & oTrack.TotalTracks.ToString
        lblTrackDuration.Text = TimeSpan.FromSeconds(oTrack.PosSec).ToString("mm\:ss") & " / " & TimeSpan.FromSeconds(oTrack.Duration).ToString("mm\:ss")
    End Sub

    ''' <summary>
    ''' Player events 17 and 27 mean playing, the other CD and DVD events stopped or paused.
    ''' </summary>
    Friend Sub CDPlayerStateChanged(ByVal iState As Integer, ByVal bCD As Boolean)
        m_bDVDinPlayer = Not bCD
        If iState = 17 OrElse iState = 27 Then
            btnCDPlay.Tag = STM.STMCOMMAND.CDS_CD_PLAY_TRACK
            btnCDPlay.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
        Else
            btnCDPlay.Tag = STM.STMCOMMAND.CDS_STATE_PLAY
            btnCDPlay.ButtonText = LOCAL.Text("ACT_BTN_PLAY", "Play")
        End If
    End Sub

#End Region

#Region " Text-to-speech source "

    ''' <summary>Speaks APPMODEL.TTSText into a WAV file in the temp folder for streaming.</summary>
    Private Function CreateWAVSourceForTTSStreaming() As String
        Dim sWav As String = IO.Path.Combine(IO.Path.GetTempPath, "TTS_" & Session.ID & ".wav")
        Speak(sWav)
        CloseWaitMessage()
        Return sWav
    End Function

    ''' <summary>Speaks APPMODEL.TTSText and builds an MFF file of it, with the sentences.</summary>
    Private Function CreateMFFSourceForTTS() As String
        Dim sWav As String = IO.Path.Combine(IO.Path.GetTempPath, "TTS_" & Session.ID & ".wav")
        Speak(sWav)
        Dim oBuilder As New MffBuilder
        AddHandler oBuilder.Progress, AddressOf mffBuilder_Progress
        AddHandler oBuilder.Completed, AddressOf mffBuilder_Completed
        TTSMFFfilename = Nothing
        oBuilder.Build(sWav, sentences, IO.Path.ChangeExtension(sWav, ".mff"))
        CloseWaitMessage()
        Return TTSMFFfilename
    End Function

    Private Sub Speak(ByVal sWav As String)
        Dim oSpeech As New TextToSpeech With {.Voice = APPMODEL.TTSVoice, .Rate = APPMODEL.TTSPlaybackRate, .Beep = APPMODEL.TTSBeep, .Silence = APPMODEL.TTSSilence, .SilenceFactor = APPMODEL.TTSSilenceFactor}
        AddHandler oSpeech.Progress, AddressOf textToSpeech_Progress
        AddHandler oSpeech.Completed, AddressOf textToSpeech_Completed
        sentencesReceived = False
        oSpeech.Speak(APPMODEL.TTSText, sWav)
    End Sub

#End Region

End Class
