''' <summary>
''' The preferences' texts in the tutor's language, and the Tutor player setting.
''' </summary>
Partial Public Class frmPreferencies

    ''' <summary>
    ''' Sets the texts of every tab, section, control, column and menu. Load calls it before and
    ''' after the layout; the values shown (paths, intervals, autoscan order) are read from the
    ''' edit links' Tags and the form's fields, so it can run again at any time.
    ''' </summary>
    Public Sub CultureChanged()
        Me.Text = LOCAL.Text("PREFS_TITLE", "Preferences")

        ' Tabs, in one row from the Tutor tab; the live stream tab comes last as it may be hidden.
        btnTutor.ButtonText = LOCAL.Text("PREFS_TAB_TUTOR", "Tutor")
        btnLogin.ButtonText = LOCAL.Text("PREFS_TAB_LOGIN", "Login")
        btnSettings.ButtonText = LOCAL.Text("PREFS_TAB_SETTINGS", "Settings")
        btnSystem.ButtonText = LOCAL.Text("PREFS_TAB_SYSTEM", "System")
        btnLiveStream.ButtonText = LOCAL.Text("PREFS_TAB_LIVESTREAM", "Live stream")
        Dim iLeft As Integer = btnTutor.Left
        For Each oTab As CmdButton.CmdButton In New CmdButton.CmdButton() {btnTutor, btnLogin, btnSettings, btnSystem, btnLiveStream}
            oTab.ButtonWidth = GetTextLength(oTab.ButtonText) + 20
            oTab.Location = New Point(iLeft, btnTutor.Top)
            iLeft = oTab.Left + oTab.Width
        Next
        btnClose.ButtonText = LOCAL.Text("PREFS_BTN_CLOSE", "Close")

        ' Tutor tab
        lblTutorInfo.Text = LOCAL.Text("PREFS_TUTOR_INFO", "Tutor")
        lblTutorName.Text = LOCAL.Text("PREFS_TUTOR_NAME", "Name:")
        lblTutorLanguage.Text = LOCAL.Text("PREFS_TUTOR_LANGUAGE", "Language")
        chkListLanguage.Text = LOCAL.Text("PREFS_CHK_LIST_LANGUAGES", "List all languages")
        chkSaveDefLang.Text = LOCAL.Text("PREFS_CHK_SAVE_DEFLANG", "Save as the default language")
        lblTutorFolders.Text = LOCAL.Text("PREFS_TUTOR_FOLDERS", "Folders")
        lnkClassDir.Text = LOCAL.Text("PREFS_LNK_CLASSDIR", "Class files:")
        lnkStudCollPath.Text = LOCAL.Text("PREFS_LNK_STUDCOLL", "Student files collection:")
        lnkSessionFolder.Text = LOCAL.Text("PREFS_LNK_SESSIONFILES", "Session files:")
        lnkMediaFileDir.Text = LOCAL.Text("PREFS_LNK_MEDIAFILES", "Media files:")
        lnkWebFilePath.Text = LOCAL.Text("PREFS_LNK_WEBPOLICY", "Web policy files:")
        lnkAppListPath.Text = LOCAL.Text("PREFS_LNK_APPLIST", "Application list files:")
        lnkDocFolder.Text = LOCAL.Text("PREFS_LNK_DOCUMENTS", "Documents:")
        lnkVocabFolder.Text = LOCAL.Text("PREFS_LNK_VOCABULARY", "Vocabulary files:")
        lnkExamTestFolder.Text = LOCAL.Text("PREFS_LNK_EXAMTEST", "Exam test files:")
        lnkExamColFolder.Text = LOCAL.Text("PREFS_LNK_EXAMCOLL", "Exam result collection:")
        lblAutoScan.Text = LOCAL.Text("PREFS_AUTOSCAN", "Autoscanning")
        lnkAutoscanPeriod.Text = LOCAL.Text("PREFS_AUTOSCAN_PERIOD", "Autoscanning period / seconds =") & " " & m_iAutoscanInterval.ToString
        UpdateAutoscanValueText(CType(m_iAutoScanOrder, UserSortMode))
        lblTutorThumbnail.Text = LOCAL.Text("PREFS_THUMBNAIL_SIZE", "Thumbnail size in the classroom")
        lblThumbnailMin.Text = LOCAL.Text("PREFS_THUMBNAIL_SMALL", "Small")
        lblThumbnailMax.Text = LOCAL.Text("PREFS_THUMBNAIL_LARGE", "Large")
        chkThumbSpacing.Text = LOCAL.Text("PREFS_CHK_THUMB_SPACING", "Space between thumbnails")

        ' Login tab
        lblTutorsDirCaption.Text = LOCAL.Text("PREFS_TUTORSDIR", "Tutors' configuration files folder:")
        btnTutorsDirectory.Text = LOCAL.Text("PREFS_BTN_CHANGE", "Change...")
        chkLoginRequest.Text = LOCAL.Text("PREFS_CHK_LOGIN_REQUIRED", "Tutor login required at start")
        lblServerCaption.Text = LOCAL.Text("PREFS_CLASSROOM_SERVER", "Classroom:")
        btnServerAddress.Text = LOCAL.Text("PREFS_BTN_CHANGE", "Change...")
        gbStudName.Text = LOCAL.Text("PREFS_GB_STUDNAMES", "Student names")
        rbStudnameExisting.Text = LOCAL.Text("PREFS_RB_NAME_EXISTING", "Use the existing names")
        rbStudNameUser.Text = LOCAL.Text("PREFS_RB_NAME_USER", "Students' login user names")
        rbStudNamePC.Text = LOCAL.Text("PREFS_RB_NAME_PC", "Computer names")
        rbStudNameIP.Text = LOCAL.Text("PREFS_RB_NAME_IP", "IP addresses")
        rbStudNameLDAP.Text = LOCAL.Text("PREFS_RB_NAME_LDAP", "LDAP names")
        rbStudNameAsk.Text = LOCAL.Text("PREFS_RB_NAME_ASK", "Ask the names from the students at every logon")
        gbStudIdentification.Text = LOCAL.Text("PREFS_GB_STUDIDENTIFICATION", "Student identification")
        rbPCname.Text = LOCAL.Text("PREFS_RB_ID_PC", "By computer name")
        rbLoginName.Text = LOCAL.Text("PREFS_RB_ID_USER", "By login user name")
        lnkRestart.Text = LOCAL.Text("PREFS_LNK_RESTART", "Restart now")

        ' Settings tab: the section titles carry + when collapsed and - when expanded.
        ToolTip1.SetToolTip(picExpandAll, LOCAL.Text("PREFS_TTIP_EXPANDALL", "Expand all"))
        ToolTip1.SetToolTip(picCollapseAll, LOCAL.Text("PREFS_TTIP_COLLAPSEALL", "Collapse all"))
        SetSectionTitle(lblActivity, LOCAL.Text("PREFS_SETTINGS_ACTIVITIES", "Activities"))
        chkTutoringMinimized.Text = LOCAL.Text("PREFS_CHK_TUTORING_NOT_MINIMIZED", "Do not minimize the Tutor window in tutoring")
        lblSelectActivities.Text = LOCAL.Text("PREFS_SELECT_ACTIVITIES", "Activities shown in the sessions:")
        chkViewAPExam.Text = LOCAL.Text("ACT_TYPE_APTEST", "AP Exam")
        chkTEM4.Text = LOCAL.Text("ACT_TYPE_TEM4", "TEM4 Oral test")
        chkTEM8.Text = LOCAL.Text("ACT_TYPE_TEM8", "TEM8 Oral test")
        chkContentExercise.Text = LOCAL.Text("ACT_TYPE_EXERCISE", "Content Exercise")
        chkDiscussion.Text = LOCAL.Text("ACT_TYPE_DISCUSSION", "Discussion")
        chkExamActivity.Text = LOCAL.Text("ACT_TYPE_EXAM", "Exam")
        chkListeningComprehension.Text = LOCAL.Text("ACT_TYPE_LISTENING_COMP", "Listening comprehension")
        chkModelImitation.Text = LOCAL.Text("ACT_TYPE_MODEL_IMIT", "Model imitation")
        chkPronunciationActivity.Text = LOCAL.Text("ACT_TYPE_PRONOUNCIATION_ACTIVITY", "Pronounciation")
        chkReadingPractice.Text = LOCAL.Text("ACT_TYPE_READING_PRACT", "Reading practice")
        chkRoundTable.Text = LOCAL.Text("ACT_TYPE_ROUNDTABLE", "Round table discussion")
        chkTelephone.Text = LOCAL.Text("ACT_TYPE_PHONE", "Telephone")
        chkTutoring.Text = LOCAL.Text("ACT_TYPE_TUTORING", "Tutoring")
        chkVocabularyTest.Text = LOCAL.Text("ACT_TYPE_VOCAB", "Vocabulary test")
        chkInterpretingSTSActivity.Text = LOCAL.Text("ACT_TYPE_INTERPRETING_STS", "Conference Interpreting")
        chkVideoPairing.Text = LOCAL.Text("ACT_TYPE_VIDEOPAIRING_ACTIVITY", "Video pairing")

        SetSectionTitle(lblAudio, LOCAL.Text("PREFS_SETTINGS_AUDIO", "Audio"))
        chkDisableAudios.Text = LOCAL.Text("PREFS_CHK_DISABLE_AUDIOS", "Disable the audio functions")
        chkMediaFileTransferMode.Text = LOCAL.Text("PREFS_CHK_STREAM_MEDIAFILES", "Stream Tutor media files")
        lblMonitorLine.Text = LOCAL.Text("PREFS_MONITOR_LINE", "Monitor input line:")
        rbStereoMix.Text = LOCAL.Text("PREFS_RB_STEREOMIX", "Stereo mix")
        rbMicroPhone.Text = LOCAL.Text("PREFS_RB_MICROPHONE", "Microphone")
        chkVADCustomSettingsEnabled.Text = LOCAL.Text("PREFS_CHK_VAD_CUSTOM", "Custom voice activity detection settings")
        lblVADEnabled.Text = LOCAL.Text("PREFS_VAD", "Voice activity detection:")
        rbVADOn.Text = LOCAL.Text("PREFS_RB_ON", "On")
        rbVADOff.Text = LOCAL.Text("PREFS_RB_OFF", "Off")
        lblVADSensitivity.Text = LOCAL.Text("PREFS_VAD_SENSITIVITY", "Sensitivity")
        lnkTutorPlayer.Text = LOCAL.Text("PREFS_LNK_TUTORPLAYER", "Tutor player:")

        SetSectionTitle(lblFolders, LOCAL.Text("PREFS_SETTINGS_FILES", "Files"))
        lnkStudentUpdatePath.Text = LOCAL.Text("PREFS_LNK_STUDUPDATE", "Student software update folder:")
        chkCollectSplitChannels.Text = LOCAL.Text("PREFS_CHK_COLLECT_SPLIT", "Collect the recording channels as separate files")
        chkFileAlwaysShare.Text = LOCAL.Text("PREFS_CHK_ALWAYS_SHARE", "Always share all files")
        chkFileLaunchMode.Text = LOCAL.Text("PREFS_CHK_LAUNCH_FROM_SHARE", "Launch files from the shared folder")
        lblDefCollType.Text = LOCAL.Text("PREFS_DEF_COLLTYPE", "Default format of collected recordings:")
        rbMff.Text = "MFF"
        rbWav.Text = "WAV"
        rbMP3.Text = "MP3"
        rbVMA.Text = "WMA"

        SetSectionTitle(lblInternet, LOCAL.Text("PREFS_SETTINGS_INTERNET", "Internet"))
        chkInternet.Text = LOCAL.Text("PREFS_CHK_INTERNET_BLOCKING", "Internet blocking enabled")
        lnkInternetBrowser.Text = LOCAL.Text("PREFS_LNK_BROWSERS", "Internet browsers:")
        chkBlockOtherBrowsers.Text = LOCAL.Text("PREFS_CHK_BLOCK_BROWSERS", "Block other browsers")

        SetSectionTitle(lblScreenTransfer, LOCAL.Text("PREFS_SETTINGS_SCREENTRANSFER", "Screen transfer"))
        chkFullScreen.Text = LOCAL.Text("PREFS_CHK_FULLSCREEN", "Full screen")
        chkStayOnTop.Text = LOCAL.Text("PREFS_CHK_STAYONTOP", "Stay on top")
        chkOnTheAir.Text = LOCAL.Text("PREFS_CHK_ONTHEAIR", "On the air window expanded")

        SetSectionTitle(lblThumbNail, LOCAL.Text("PREFS_SETTINGS_THUMBNAILS", "Thumbnails"))
        lnkThumbNailInterval.Text = LOCAL.Text("PREFS_THUMBNAIL_INTERVAL", "Thumbnail update interval / seconds =") & "  " & (APPMODEL.ThumbNailInterval / 1000).ToString
        lnkSnapshotInterval.Text = LOCAL.Text("PREFS_SNAPSHOT_INTERVAL", "Snapshot update interval / seconds =") & "  " & (APPMODEL.SnapShotInterval / 1000).ToString

        SetSectionTitle(lblTTS, LOCAL.Text("PREFS_SETTINGS_TTS", "Text to speech"))
        lblVoices.Text = LOCAL.Text("PREFS_SETTINGS_LBL_VOICE", "Voice for Speech")
        lblPlaybackRate.Text = LOCAL.Text("PREFS_SETTINGS_LBL_SPEECHRATE", "Speech rate")
        lblRateSlower.Text = LOCAL.Text("PREFS_RATE_SLOWER", "Slower")
        lblRateDefault.Text = LOCAL.Text("PREFS_RATE_NORMAL", "Normal")
        lblRateFaster.Text = LOCAL.Text("PREFS_RATE_FASTER", "Faster")
        chkTTSBookmarks.Text = LOCAL.Text("PREFS_SETTINGS_TTS_CHK_BOOKMARKS", "Bookmarks for sentences") & " (" & LOCAL.Text("PREFS_SETTINGS_TTS_STREAMING_DISABLE_REQUIRED", "Stream Tutor media files is required to be disabled") & ")"
        chkTTSSubtitles.Text = LOCAL.Text("PREFS_SETTINGS_TTS_CHK_SUBTITLES", "Subtitles for sentences") & " (" & LOCAL.Text("PREFS_SETTINGS_TTS_STREAMING_DISABLE_REQUIRED", "Stream Tutor media files is required to be disabled") & ")"
        chkTTSBeep.Text = LOCAL.Text("PREFS_SETTINGS_TTS_BEEP", "Add beep after each sentence")
        UpdateTTSSilenceText()
        lblSilenceMin.Text = tbSilenceRatio.Minimum.ToString & "%"
        lblSilenceMax.Text = tbSilenceRatio.Maximum.ToString & "%"
        lblSilenceDefault.Text = LOCAL.Text("PREFS_SILENCE_DEFAULT", "Default")

        SetSectionTitle(lblView, LOCAL.Text("PREFS_SETTINGS_VIEW", "View"))

        SetSectionTitle(lblWlan, LOCAL.Text("PREFS_SETTINGS_NETWORK", "Network"))
        chkDisableScreenTransfer.Text = LOCAL.Text("PREFS_CHK_DISABLE_SCREENTRANSFER", "Disable screen transfer")
        lblLANConntype.Text = LOCAL.Text("PREFS_CONNECTION_TYPE", "Connection type:")
        rbLAN.Text = LOCAL.Text("PREFS_RB_LAN", "LAN")
        rbWLANSlow.Text = LOCAL.Text("PREFS_RB_WLAN_SLOW", "Slow wireless LAN")
        rbWLANFast.Text = LOCAL.Text("PREFS_RB_WLAN_FAST", "Fast wireless LAN")
        rbMultipoint.Text = LOCAL.Text("PREFS_RB_MULTIPOINT", "Multipoint")
        chkUnicast.Text = LOCAL.Text("PREFS_CHK_UNICAST", "Use unicast")

        ' System tab
        lblLogsCaption.Text = LOCAL.Text("PREFS_LOGS", "System logs")
        rbLogsStandard.Text = LOCAL.Text("PREFS_RB_LOGS_STANDARD", "Standard logging")
        rbLogsExtended.Text = LOCAL.Text("PREFS_RB_LOGS_EXTENDED", "Extended logging")
        lnkLogsOpen.Text = LOCAL.Text("PREFS_LNK_LOGS_OPEN", "Open the log folder")
        lnkLogsTutor.Text = LOCAL.Text("PREFS_LNK_LOGS_TUTOR", "Open the current log file")
        lnkLogsCompress.Text = LOCAL.Text("PREFS_LNK_LOGS_COMPRESS", "Save the system logs as a ZIP file...")
        lnkLogsRemove.Text = LOCAL.Text("PREFS_LNK_LOGS_REMOVE", "Remove the system logs")
        lblSystemConfigCaption.Text = LOCAL.Text("PREFS_SYSCONF", "System configuration")
        btnSystemConfig.Text = LOCAL.Text("PREFS_BTN_SYSCONF", "Change system configuration settings...")

        ' Live stream tab
        lblSelectedStreamerCaption.Text = LOCAL.Text("PREFS_SELECTED_STREAMER", "Video streamer in use:")
        btnStreamServerDeselect.ButtonToolTip = LOCAL.Text("PREFS_TTIP_STREAMER_DESELECT", "Stop using the video streamer")
        lblStreamers.Text = LOCAL.Text("PREFS_STREAMERS", "Video streamers:")
        colAddress.Text = LOCAL.Text("PREFS_COL_ADDRESS", "Address")
        colStatus.Text = LOCAL.Text("PREFS_COL_STATUS", "Status")
        btnStreamersRefresh.ButtonText = LOCAL.Text("PREFS_BTN_REFRESH", "Refresh")
        btnStreamServerSelect.ButtonText = LOCAL.Text("PREFS_BTN_SELECT", "Select")
        btnStreamServerAdd.ButtonText = LOCAL.Text("PREFS_BTN_ADD", "Add")
        btnStreamServerRemove.ButtonText = LOCAL.Text("PREFS_BTN_REMOVE", "Remove")
        btnStreamServerEdit.ButtonText = LOCAL.Text("PREFS_BTN_EDIT", "Edit")
        btnVideoCardConfig.ButtonText = LOCAL.Text("PREFS_BTN_VIDEOCARD", "Video card settings")
        btnVideoCardConfig.ButtonWidth = GetTextLength(btnVideoCardConfig.ButtonText) + 20
        gbStreamRate.Text = LOCAL.Text("PREFS_GB_STREAMRATE", "Stream quality")
        rbStreamRateBest.Text = LOCAL.Text("PREFS_RB_RATE_BEST", "Best")
        rbStreamRateHigh.Text = LOCAL.Text("PREFS_RB_RATE_HIGH", "High")
        rbStreamRateMedium.Text = LOCAL.Text("PREFS_RB_RATE_MEDIUM", "Medium")
        rbStreamRateLow.Text = LOCAL.Text("PREFS_RB_RATE_LOW", "Low")
        rbStreamRateMobile.Text = LOCAL.Text("PREFS_RB_RATE_MOBILE", "Mobile")
        gbVideoInput.Text = LOCAL.Text("PREFS_GB_VIDEOINPUT", "Video input")
        rbComposite1.Text = LOCAL.Text("PREFS_RB_COMPOSITE1", "Composite 1")
        rbComposite2.Text = LOCAL.Text("PREFS_RB_COMPOSITE2", "Composite 2")
        rbCompViaSvideo.Text = LOCAL.Text("PREFS_RB_COMP_VIA_SVIDEO", "Composite via S-Video")
        rbSVideo1.Text = "S-Video"
        gbVideoSize.Text = LOCAL.Text("PREFS_GB_VIDEOSIZE", "Video size")
        rbVideoSizeD1.Text = "D1"
        rbVideoSizeCIF.Text = "CIF"
        rbVideoSizeGCIF.Text = "GCIF"
        gbDeinterlace.Text = LOCAL.Text("PREFS_GB_DEINTERLACE", "Deinterlace")
        rbDeinterlaceNone.Text = LOCAL.Text("PREFS_RB_DEINTERLACE_NONE", "None")
        rbDeinterlaceScale.Text = LOCAL.Text("PREFS_RB_DEINTERLACE_SCALE", "Scale")
        rbDeinterlaceX.Text = "X"
        gbNorm.Text = LOCAL.Text("PREFS_GB_NORM", "Video norm")
        rbNormPal.Text = "PAL"
        rbNormNTSC.Text = "NTSC"
        lnkStreamCompnentMissing.Text = LOCAL.Text("PREFS_LNK_STREAM_COMPONENT_MISSING", "A video streaming component is missing")
        lnkWaitCancel.Text = LOCAL.Text("PREFS_BTN_CANCEL", "Cancel")

        ' Autoscan order menu
        mnuPosition.Text = LOCAL.Text("PREFS_MNU_POSITION", "Use students' position numbers")
        mnuPositionAsc.Text = LOCAL.Text("PREFS_MNU_ASC", "Ascending order")
        mnuPositionDesc.Text = LOCAL.Text("PREFS_MNU_DESC", "Descending order")
        mnuName.Text = LOCAL.Text("PREFS_MNU_NAME", "Use students' names")
        mnuNameAsc.Text = mnuPositionAsc.Text
        mnuNameDesc.Text = mnuPositionDesc.Text
        mnuLocation.Text = LOCAL.Text("PREFS_MNU_LOCATION", "Use students' locations")
        mnuFrontToBack.Text = LOCAL.Text("PREFS_MNU_FRONT_TO_BACK", "Front to Back")
        mnuBackToFront.Text = LOCAL.Text("PREFS_MNU_BACK_TO_FRONT", "Back to Front")
        mnuFrontToBackLeftToRight.Text = LOCAL.Text("PREFS_MNU_LEFT_TO_RIGHT", "Left to Right")
        mnuFrontToBackRightToLeft.Text = LOCAL.Text("PREFS_MNU_RIGHT_TO_LEFT", "Right to Left")
        mnuBackToFrntLeftToRight.Text = mnuFrontToBackLeftToRight.Text
        mnuBackToFrntRightToLeft.Text = mnuFrontToBackRightToLeft.Text

        ' Warnings at the bottom
        lnkTutorFileException.Text = LOCAL.Text("PREFS_LNK_TUTORFILE_ERR", "Tutor file cannot be written. Click to try again.")
        lnkApplicationException.Text = LOCAL.Text("PREFS_LNK_SETTINGS_ERR", "Settings cannot be written. Click to try again.")
        lnkClassFileException.Text = LOCAL.Text("PREFS_LNK_CLASSDIR_ERR", "Class files folder is not available. Click to check it again.")

        ' The edit links show their path, kept in the Tag, or that none is defined; in each panel
        ' they start in one column after the longest caption, whatever its length in this language.
        Dim aPairs()() As LinkLabel = {
                New LinkLabel() {lnkClassDir, lnkClassDirEdit}, New LinkLabel() {lnkStudCollPath, lnkStudCollPathEdit},
                New LinkLabel() {lnkSessionFolder, lnkSessionFolderEdit}, New LinkLabel() {lnkMediaFileDir, lnkMediaFileDirEdit},
                New LinkLabel() {lnkWebFilePath, lnkWebFilePathEdit}, New LinkLabel() {lnkAppListPath, lnkAppListPathEdit},
                New LinkLabel() {lnkDocFolder, lnkDocFolderEdit}, New LinkLabel() {lnkVocabFolder, lnkVocabFolderEdit},
                New LinkLabel() {lnkExamTestFolder, lnkExamTestFolderEdit}, New LinkLabel() {lnkExamColFolder, lnkExamColFolderEdit},
                New LinkLabel() {lnkInternetBrowser, lnkInternetBrowserEdit}, New LinkLabel() {lnkTutorPlayer, lnkTutorPlayerEdit},
                New LinkLabel() {lnkStudentUpdatePath, lnkStudUpdPathEdit}}
        Dim oColumns As New Dictionary(Of Control, Integer)
        For Each oPair As LinkLabel() In aPairs
            Dim sValue As String = CStr(oPair(1).Tag)
            If String.IsNullOrEmpty(sValue) Then
                oPair(1).Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
            Else
                oPair(1).Text = sValue
            End If
            If Not oColumns.ContainsKey(oPair(0).Parent) OrElse oColumns(oPair(0).Parent) < oPair(0).Right + 5 Then oColumns(oPair(0).Parent) = oPair(0).Right + 5
        Next
        For Each oPair As LinkLabel() In aPairs
            oPair(1).Left = oColumns(oPair(0).Parent)
        Next
        lnkTutorNameEdit.Left = Math.Max(lnkTutorNameEdit.Left, lblTutorName.Right + 5)
        lblThumbnailMax.Left = thumbSlider.Right

        ' The video streamer in use, by the address the streamer buttons compare.
        If APPMODEL.VideoStreamServer Is Nothing Then
            lblSelectedStreamer.Text = ""
        Else
            lblSelectedStreamer.Text = CStr(APPMODEL.VideoStreamServer.Server(Streamer.Properties.Address))
        End If
    End Sub

    ''' <summary>
    ''' A section title starts with - while its panel is expanded and + while it is collapsed, the
    ''' signs UpdatePanelHeight swaps.
    ''' </summary>
    Private Sub SetSectionTitle(ByVal lbl As Label, ByVal sTitle As String)
        If lbl.Tag IsNot Nothing AndAlso CInt(lbl.Tag) = COLLAPSED Then
            lbl.Text = "+ " & sTitle
        Else
            lbl.Text = "- " & sTitle
        End If
    End Sub

    ''' <summary>
    ''' The Tutor player the activities open as their media source, stored like the browsers.
    ''' </summary>
    Private Sub ApplyTutorPlayer(ByVal sPath As String)
        APPMODEL.TutorPlayer = sPath

        ' The model keeps the new player even when settings cannot be written; only the red link
        ' colour signals the failure.
        If APPSETTINGS.WritingPossible Then
            APPSETTINGS.TutorPlayer = APPMODEL.TutorPlayer
            ShowSettingSucceededStatus()
        Else
            lnkApplicationException.LinkColor = Color.Red
        End If

        If APPMODEL.TutorPlayer.Length = 0 Then
            lnkTutorPlayerEdit.Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
            lnkTutorPlayerEdit.Tag = ""
        Else
            lnkTutorPlayerEdit.Text = APPMODEL.TutorPlayer
            lnkTutorPlayerEdit.Tag = APPMODEL.TutorPlayer
        End If
        APPLOG.WriteLine("TutorPlayer changed          Player: " & APPMODEL.TutorPlayer)
    End Sub

End Class
