Option Explicit On

Imports System.Runtime.InteropServices
Imports GUICommon.GUICommon
Imports GUICommon.BaseMergableDialog
Imports System.ComponentModel
Imports GUICommon.LOCALCOMMON
Imports GUICommon.LicHelperCommon
Imports GUICommon.Friend_Declares
Imports GUICommon.WindowsOS
Imports System.IO
Imports System.Configuration.Install
Imports System.Threading
Imports BrandPridelio.TutorCommon
Imports GUICommon.DialogBrand
Imports TTSSettings.TTSSettingsCommon
Imports BrandPridelio.TutorCommon.Constant
Imports Tutor400.SettingsManager
Imports Tutor400.FileCollectionManager
Imports Pridelio.Speech

''' <summary>
''' The preferences' control handlers: each check box, radio button, slider and link stores its
''' setting in the application model and, where the settings file can be written, in the
''' settings file, as the form's Load reads them back.
''' </summary>
Partial Public Class frmPreferencies

#Region "Helpers"

    ''' <summary>
    ''' True when the settings file can be written; otherwise the exception link turns red.
    ''' </summary>
    Private Function SettingsWritable() As Boolean
        If APPSETTINGS.WritingPossible Then Return True
        lnkApplicationException.LinkColor = Color.Red
        Return False
    End Function

    ''' <summary>
    ''' Asks a new value in the range iMin..iMax, again until it is in range; False on Cancel.
    ''' </summary>
    Private Function AskValue(ByVal sPrompt As String, ByVal iCurrent As Integer, ByVal iMin As Integer, ByVal iMax As Integer, ByRef iValue As Integer) As Boolean
        Dim sDefault As String = iCurrent.ToString
        Do
            Dim sInput As String = InputBox(sPrompt & " (" & iMin.ToString & "..." & iMax.ToString & ").", BRAND.THISAPPLICATION_NAME, sDefault)
            If sInput.Length = 0 Then Return False
            If IsNumeric(sInput) AndAlso CInt(Val(sInput)) >= iMin AndAlso CInt(Val(sInput)) <= iMax Then
                iValue = CInt(Val(sInput))
                Return True
            End If
            sDefault = sInput
        Loop
    End Function

    ''' <summary>
    ''' Stores the screen transfer options as the flags modMain reads them: a set bit turns the
    ''' option off.
    ''' </summary>
    Private Sub SaveScreenTransferSettings()
        Dim iFlags As Integer = 0
        If Not APPMODEL.ScreenTransferEnabled Then iFlags = iFlags Or ScreenTransferFlag.Disabled
        If Not APPMODEL.ScreenTransferFullScreen Then iFlags = iFlags Or ScreenTransferFlag.ShowInWindow
        If Not APPMODEL.ScreenTransferStayOnTop Then iFlags = iFlags Or ScreenTransferFlag.OriginalTopOrder
        If Not APPMODEL.OnTheAirSizeExpanded Then iFlags = iFlags Or ScreenTransferFlag.OnTheAirSizeSuppressed
        If SettingsWritable() Then
            APPSETTINGS.ScreenTransfer = iFlags
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("ScreenTransfer changed       Value: " & iFlags.ToString)
    End Sub

    Private Sub SaveStreamSetting(ByVal rb As RadioButton, ByVal iItem As Integer)
        If Not m_bFormLoaded OrElse Not rb.Checked Then Return
        APPMODEL.StreamSetupInfo.Item(iItem) = CStr(rb.Tag)
        If SettingsWritable() Then
            APPSETTINGS.WriteVideoStreamerProperties(APPMODEL.StreamSetupInfo)
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("Stream setting changed       Item: " & iItem.ToString & "  Value: " & CStr(rb.Tag))
    End Sub

    Private Sub UpdateVADControls()
        Dim bCustom As Boolean = chkVADCustomSettingsEnabled.Checked
        lblVADEnabled.Visible = bCustom
        rbVADOff.Visible = bCustom
        rbVADOn.Visible = bCustom
        tbVADSensitivity.Visible = bCustom And rbVADOn.Checked
        lblVADSensitivity.Visible = bCustom And rbVADOn.Checked
        lblVADEnabled.Enabled = bCustom
        rbVADOff.Enabled = bCustom
        rbVADOn.Enabled = bCustom
        tbVADSensitivity.Enabled = bCustom And rbVADOn.Checked
        lblVADSensitivity.Enabled = bCustom And rbVADOn.Checked
    End Sub

#End Region

#Region "Activities"

    ''' <summary>
    ''' An activity's check box shows or hides it in the sessions' activity lists.
    ''' </summary>
    Private Sub chkActivity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkViewAPExam.CheckedChanged, chkTEM4.CheckedChanged, chkTEM8.CheckedChanged, chkContentExercise.CheckedChanged,
                chkDiscussion.CheckedChanged, chkExamActivity.CheckedChanged, chkListeningComprehension.CheckedChanged,
                chkModelImitation.CheckedChanged, chkPronunciationActivity.CheckedChanged, chkReadingPractice.CheckedChanged,
                chkRoundTable.CheckedChanged, chkTelephone.CheckedChanged, chkTutoring.CheckedChanged, chkVocabularyTest.CheckedChanged,
                chkInterpretingSTSActivity.CheckedChanged, chkVideoPairing.CheckedChanged
        If Not m_bFormLoaded Then Return
        Dim chk As CheckBox = CType(sender, CheckBox)
        Dim iFlag As ViewFlag
        Select Case True
            Case chk Is chkViewAPExam : iFlag = ViewFlag.ViewAPExamActivity
            Case chk Is chkTEM4 : iFlag = ViewFlag.ViewTEM4Activity
            Case chk Is chkTEM8 : iFlag = ViewFlag.ViewTEM8Activity
            Case chk Is chkContentExercise : iFlag = ViewFlag.ViewContentExerciseActivity
            Case chk Is chkDiscussion : iFlag = ViewFlag.ViewDiscussionActivity
            Case chk Is chkExamActivity : iFlag = ViewFlag.ViewExamActivity
            Case chk Is chkListeningComprehension : iFlag = ViewFlag.ViewListeningComprehensionActivity
            Case chk Is chkModelImitation : iFlag = ViewFlag.ViewModelImitationActivity
            Case chk Is chkPronunciationActivity : iFlag = ViewFlag.ViewPronunciationActivity
            Case chk Is chkReadingPractice : iFlag = ViewFlag.ViewReadingPracticeActivity
            Case chk Is chkRoundTable : iFlag = ViewFlag.ViewRoundTableActivity
            Case chk Is chkTelephone : iFlag = ViewFlag.ViewTelephoneActivity
            Case chk Is chkTutoring : iFlag = ViewFlag.ViewTutoringActivity
            Case chk Is chkVocabularyTest : iFlag = ViewFlag.ViewVocabularyTestActivity
            Case chk Is chkInterpretingSTSActivity : iFlag = ViewFlag.ViewInterpretingSTSActivity
            Case Else : iFlag = ViewFlag.ViewVideoPairingActivity
        End Select
        If chk.Checked Then
            APPMODEL.ViewInfo = APPMODEL.ViewInfo Or iFlag
        ElseIf (APPMODEL.ViewInfo And iFlag) = iFlag Then
            APPMODEL.ViewInfo = APPMODEL.ViewInfo - iFlag
        End If
        If SettingsWritable() Then
            APPSETTINGS.ViewInfo = APPMODEL.ViewInfo
            ShowSettingSucceededStatus()
        End If
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            oSes.Controller.ModuleInfoChanged()
        Next
        APPLOG.WriteLine("Activity shown changed       " & chk.Name & " = " & chk.Checked.ToString)
    End Sub

#End Region

#Region "Audio"

    Private Sub chkDisableAudios_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisableAudios.CheckedChanged
        chkMediaFileTransferMode.Enabled = Not chkDisableAudios.Checked
        rbStereoMix.Enabled = Not chkDisableAudios.Checked
        rbMicroPhone.Enabled = Not chkDisableAudios.Checked
        If Not m_bFormLoaded Then Return
        APPMODEL.AudioMode = If(chkDisableAudios.Checked, AudioModeType.DISABLED, AudioModeType.Full)
        If SettingsWritable() Then
            APPSETTINGS.AudioMode = APPMODEL.AudioMode
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("AudioMode changed            Value: " & CStr(APPMODEL.AudioMode))
    End Sub

    Private Sub chkMediaFileTransferMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMediaFileTransferMode.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.StreamTutorMediaFile = chkMediaFileTransferMode.Checked
        If SettingsWritable() Then
            APPSETTINGS.StreamTutorMediaFile = APPMODEL.StreamTutorMediaFile
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("StreamTutorMediaFile changed Value: " & APPMODEL.StreamTutorMediaFile.ToString)
    End Sub

    ''' <summary>
    ''' Stereo mix or microphone is the line the tutor's monitor listens to.
    ''' </summary>
    Private Sub rbStereoMix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbStereoMix.CheckedChanged
        If Not m_bFormLoaded Then Return
        m_iMonitorInputLine = CInt(If(rbStereoMix.Checked, MonitorInputLineType.STEREOMIX, MonitorInputLineType.MICROPHONE))
        RegCURRENTUSER.MonitorInputLine = m_iMonitorInputLine
        MySTM.MonitorInputLine = m_iMonitorInputLine
        ShowSettingSucceededStatus()
        APPLOG.WriteLine("MonitorInputLine changed     Value: " & m_iMonitorInputLine.ToString)
    End Sub

    Private Sub chkVADCustomSettingsEnabled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVADCustomSettingsEnabled.CheckedChanged
        UpdateVADControls()
        If Not m_bFormLoaded Then Return
        APPMODEL.VADCustomSettingEnabled = chkVADCustomSettingsEnabled.Checked
        If SettingsWritable() Then
            APPSETTINGS.VADCustomSettingsEnabled = APPMODEL.VADCustomSettingEnabled
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("VADCustomSettings changed    Value: " & chkVADCustomSettingsEnabled.Checked.ToString)
    End Sub

    Private Sub rbVADOn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbVADOn.CheckedChanged
        UpdateVADControls()
        If Not m_bFormLoaded Then Return
        APPMODEL.VADEnabled = rbVADOn.Checked
        If SettingsWritable() Then
            APPSETTINGS.VADEnabled = APPMODEL.VADEnabled
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("VADEnabled changed           Value: " & rbVADOn.Checked.ToString)
    End Sub

    Private Sub tbVADSensitivity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbVADSensitivity.ValueChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.VADSensitivity = tbVADSensitivity.Value
        If SettingsWritable() Then
            APPSETTINGS.VADSensitivity = APPMODEL.VADSensitivity
            ShowSettingSucceededStatus()
        End If
    End Sub

    Private Sub lnkTutorPlayer_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkTutorPlayer.LinkClicked
        Dim sPlayer As String = clsAppController.SelectTutorPlayer(APPMODEL.TutorPlayer)
        If sPlayer.Length > 0 Then ApplyTutorPlayer(sPlayer)
    End Sub

#End Region

#Region "Files and collection"

    Private Sub chkCollectSplitChannels_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCollectSplitChannels.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.FileCollectSeparateAsStereo = chkCollectSplitChannels.Checked
        If SettingsWritable() Then
            APPSETTINGS.FileCollectSeparateAsStereo = APPMODEL.FileCollectSeparateAsStereo
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("CollectSeparateAsStereo changed Value: " & chkCollectSplitChannels.Checked.ToString)
    End Sub

    ''' <summary>
    ''' Sharing every file launches them all from the server, so server launch mode is then
    ''' forced on and locked.
    ''' </summary>
    Private Sub chkFileAlwaysShare_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFileAlwaysShare.CheckedChanged
        If chkFileAlwaysShare.Checked Then chkFileLaunchMode.Checked = True
        chkFileLaunchMode.Enabled = Not chkFileAlwaysShare.Checked
        If Not m_bFormLoaded Then Return
        APPMODEL.AlwaysShare = chkFileAlwaysShare.Checked
        If SettingsWritable() Then
            APPSETTINGS.AlwaysShare = APPMODEL.AlwaysShare
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("AlwaysShare changed          Value: " & chkFileAlwaysShare.Checked.ToString)
    End Sub

    ''' <summary>
    ''' Checked launches files from the server's share; unchecked gives the settings' default mode.
    ''' </summary>
    Private Sub chkFileLaunchMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFileLaunchMode.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.FileLaunchMode = If(chkFileLaunchMode.Checked, CInt(FileLaunchType.LaunchFromSharedFolder), CInt(FileLaunchType.CopyAndLaunch))
        If SettingsWritable() Then
            APPSETTINGS.FileLaunchMode = APPMODEL.FileLaunchMode
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("FileLaunchMode changed       Value: " & CStr(APPMODEL.FileLaunchMode))
    End Sub

    ''' <summary>
    ''' The default format of collected recordings; each button's Tag holds its format.
    ''' </summary>
    Private Sub rbCollectType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMff.CheckedChanged, rbWav.CheckedChanged, rbMP3.CheckedChanged, rbVMA.CheckedChanged
        Dim rb As RadioButton = CType(sender, RadioButton)
        If Not m_bFormLoaded OrElse Not rb.Checked Then Return
        APPMODEL.FileCollectType = rb.Tag
        If SettingsWritable() Then
            APPSETTINGS.FileCollectType = CInt(APPMODEL.FileCollectType)
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("FileCollectType changed      Value: " & CStr(rb.Tag))
    End Sub

    Private Sub lnkStudentUpdatePath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkStudentUpdatePath.Click
        Using dlg As New OpenFileDialog
            dlg.Title = BRAND.THISAPPLICATION_NAME
            dlg.FileName = CStr(lnkStudUpdPathEdit.Tag)
            If dlg.ShowDialog(Me) = DialogResult.OK Then VerifyInputAndCopyStudentUpdateFile(dlg.FileName)
        End Using
    End Sub

#End Region

#Region "Internet"

    Private Sub chkInternet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInternet.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.InternetBlockingEnabled = chkInternet.Checked
        If SettingsWritable() Then
            APPSETTINGS.BlockInternet = APPMODEL.InternetBlockingEnabled
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("InternetBlocking changed     Value: " & chkInternet.Checked.ToString)
    End Sub

    Private Sub chkBlockOtherBrowsers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBlockOtherBrowsers.Click
        APPMODEL.BlockOtherBrowsers = chkBlockOtherBrowsers.Checked
        If SettingsWritable() Then
            APPSETTINGS.BlockBrowsers = APPMODEL.BlockOtherBrowsers
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("BlockOtherBrowsers changed   Value: " & chkBlockOtherBrowsers.Checked.ToString)
    End Sub

    ''' <summary>
    ''' Adds a browser program, chosen from the disk, to the browsers the blocking allows.
    ''' </summary>
    Private Sub lnkInternetBrowser_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkInternetBrowser.LinkClicked
        Using dlg As New OpenFileDialog
            dlg.Title = BRAND.THISAPPLICATION_NAME
            dlg.Filter = "*.exe|*.exe"
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim sBrowser As String = IO.Path.GetFileName(dlg.FileName)
            If APPMODEL.InternetBrowsers.Length = 0 Then
                ApplyBrowsers(sBrowser)
            Else
                ApplyBrowsers(APPMODEL.InternetBrowsers & ";" & sBrowser)
            End If
        End Using
    End Sub

#End Region

#Region "Screen transfer, thumbnails and autoscan"

    Private Sub chkDisableScreenTransfer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisableScreenTransfer.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.ScreenTransferEnabled = Not chkDisableScreenTransfer.Checked
        pnlScreenTransfer.Enabled = APPMODEL.ScreenTransferEnabled
        SaveScreenTransferSettings()
    End Sub

    Private Sub chkFullScreen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFullScreen.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.ScreenTransferFullScreen = chkFullScreen.Checked
        SaveScreenTransferSettings()
    End Sub

    Private Sub chkStayOnTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStayOnTop.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.ScreenTransferStayOnTop = chkStayOnTop.Checked
        SaveScreenTransferSettings()
    End Sub

    Private Sub chkOnTheAir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnTheAir.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.OnTheAirSizeExpanded = chkOnTheAir.Checked
        SaveScreenTransferSettings()
    End Sub

    Private Sub lnkThumbNailInterval_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkThumbNailInterval.LinkClicked
        Dim iSeconds As Integer
        If AskValue(LOCAL.Text("PREFS_DLG_TN_RATE", "Give new Thumbnail update interval value in seconds"), APPMODEL.ThumbNailInterval \ 1000, 5, 3600, iSeconds) Then
            APPMODEL.ThumbNailInterval = iSeconds * 1000
            If SettingsWritable() Then
                APPSETTINGS.ThumbNailInterval = APPMODEL.ThumbNailInterval
                ShowSettingSucceededStatus()
            End If
            CultureChanged()
            APPLOG.WriteLine("ThumbNailInterval changed    Value: " & APPMODEL.ThumbNailInterval.ToString)
        End If
    End Sub

    Private Sub lnkSnapshotInterval_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkSnapshotInterval.LinkClicked
        Dim iSeconds As Integer
        If AskValue(LOCAL.Text("PREFS_DLG_SS_RATE", "Give new Snapshot request interval value in seconds"), APPMODEL.SnapShotInterval \ 1000, 5, 3600, iSeconds) Then
            APPMODEL.SnapShotInterval = iSeconds * 1000
            If SettingsWritable() Then
                APPSETTINGS.SnapShotInterval = APPMODEL.SnapShotInterval
                ShowSettingSucceededStatus()
            End If
            CultureChanged()
            APPLOG.WriteLine("SnapShotInterval changed     Value: " & APPMODEL.SnapShotInterval.ToString)
        End If
    End Sub

    Private Sub lnkAutoscanPeriod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAutoscanPeriod.Click
        Dim iSeconds As Integer
        If AskValue(LOCAL.Text("PREFS_DLG_AUTOSCAN_PERIOD", "Give new autoscanning period in seconds"), m_iAutoscanInterval, 5, 180, iSeconds) Then
            m_iAutoscanInterval = iSeconds
            APPMODEL.TutorPreference.AutoScanInterval = iSeconds
            APPLOG.WriteLine("AutoScanInterval changed     Value: " & iSeconds.ToString)
            CultureChanged()
            SaveTutorConfigFileSettings()
        End If
    End Sub

    ''' <summary>
    ''' The autoscan order is chosen from the order menu, shown under the link.
    ''' </summary>
    Private Sub lnkAutoscanScanOrder_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lnkAutoscanScanOrder.MouseDown
        ContextMenu1.Show(lnkAutoscanScanOrder, New Point(0, lnkAutoscanScanOrder.Height))
    End Sub

    Private Sub mnuNameAsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNameAsc.Click
        UpdateAutoscanValue(UserSortMode.NameASC)
    End Sub

    Private Sub mnuNameDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNameDesc.Click
        UpdateAutoscanValue(UserSortMode.NameDESC)
    End Sub

    Private Sub mnuPositionAsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPositionAsc.Click
        UpdateAutoscanValue(UserSortMode.PositionASC)
    End Sub

    Private Sub mnuPositionDesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPositionDesc.Click
        UpdateAutoscanValue(UserSortMode.PositionDESC)
    End Sub

    Private Sub mnuFrontToBackLeftToRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFrontToBackLeftToRight.Click
        UpdateAutoscanValue(UserSortMode.LocationLR)
    End Sub

    Private Sub mnuFrontToBackRightToLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFrontToBackRightToLeft.Click
        UpdateAutoscanValue(UserSortMode.LocationRL)
    End Sub

    Private Sub mnuBackToFrntLeftToRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBackToFrntLeftToRight.Click
        UpdateAutoscanValue(UserSortMode.LocationBFLR)
    End Sub

    Private Sub mnuBackToFrntRightToLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBackToFrntRightToLeft.Click
        UpdateAutoscanValue(UserSortMode.LocationBFRL)
    End Sub

#End Region

#Region "Text to speech"

    Private Sub cboVoices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboVoices.SelectedIndexChanged
        If Not m_bFormLoaded OrElse cboVoices.SelectedValue Is Nothing Then Return
        APPMODEL.TTSVoice = CStr(cboVoices.SelectedValue)
        If SettingsWritable() Then
            APPSETTINGS.TTSVoice = APPMODEL.TTSVoice
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("TTSVoice changed             Value: " & APPMODEL.TTSVoice)
    End Sub

    Private Sub tbPlaybackRate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPlaybackRate.ValueChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.TTSPlaybackRate = tbPlaybackRate.Value
        If SettingsWritable() Then
            APPSETTINGS.TTSPlaybackRate = APPMODEL.TTSPlaybackRate
            ShowSettingSucceededStatus()
        End If
    End Sub

    Private Sub chkTTSBookmarks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTTSBookmarks.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.TTSAutomaticBookmarks = chkTTSBookmarks.Checked
        If SettingsWritable() Then
            APPSETTINGS.TTSAutomaticBookmarks = APPMODEL.TTSAutomaticBookmarks
            ShowSettingSucceededStatus()
        End If
    End Sub

    Private Sub chkTTSSubtitles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTTSSubtitles.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.TTSAutomaticSubtitles = chkTTSSubtitles.Checked
        If SettingsWritable() Then
            APPSETTINGS.TTSAutomaticSubtitles = APPMODEL.TTSAutomaticSubtitles
            ShowSettingSucceededStatus()
        End If
    End Sub

    Private Sub chkTTSBeep_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTTSBeep.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.TTSBeep = chkTTSBeep.Checked
        If SettingsWritable() Then
            APPSETTINGS.TTSAutomaticBeep = APPMODEL.TTSBeep
            ShowSettingSucceededStatus()
        End If
    End Sub

    ''' <summary>
    ''' The silence check box shows the silence ratio while silence is on, as Load writes it.
    ''' </summary>
    Private Sub chkTTSSilence_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTTSSilence.CheckedChanged
        If Not m_bFormLoaded Then Return
        UpdateTTSSilenceText()
        APPMODEL.TTSSilence = chkTTSSilence.Checked
        If SettingsWritable() Then
            APPSETTINGS.TTSAutomaticSilence = APPMODEL.TTSSilence
            ShowSettingSucceededStatus()
        End If
    End Sub

    Private Sub tbSilenceRatio_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSilenceRatio.ValueChanged
        If Not m_bFormLoaded Then Return
        UpdateTTSSilenceText()
        APPMODEL.TTSSilenceFactor = tbSilenceRatio.Value
        If SettingsWritable() Then
            APPSETTINGS.TTSAutomaticSilencePercentage = APPMODEL.TTSSilenceFactor
            ShowSettingSucceededStatus()
        End If
    End Sub

    Private Sub UpdateTTSSilenceText()
        chkTTSSilence.Text = LOCAL.Text("PREFS_SETTINGS_TTS_SILENCE", "Add silence after each sentence")
        If chkTTSSilence.Checked Then chkTTSSilence.Text &= " (" & tbSilenceRatio.Value & "%)"
    End Sub

#End Region

#Region "Connection"

    ''' <summary>
    ''' The network the classroom runs on; the state manager takes the new settings at once.
    ''' </summary>
    Private Sub rbConnection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbLAN.CheckedChanged, rbWLANFast.CheckedChanged, rbWLANSlow.CheckedChanged, rbMultipoint.CheckedChanged
        Dim rb As RadioButton = CType(sender, RadioButton)
        If Not m_bFormLoaded OrElse Not rb.Checked Then Return
        Select Case True
            Case rb Is rbLAN : APPMODEL.ConnectionMode = ConnectionType.LAN
            Case rb Is rbWLANFast : APPMODEL.ConnectionMode = ConnectionType.FASTWLAN
            Case rb Is rbWLANSlow : APPMODEL.ConnectionMode = ConnectionType.SLOWWLAN
            Case Else : APPMODEL.ConnectionMode = ConnectionType.MULTI_POINT
        End Select
        If SettingsWritable() Then
            APPSETTINGS.ConnectionMode = APPMODEL.ConnectionMode
            ShowSettingSucceededStatus()
        End If
        MySTM.ApplyConnectionSettings()
        APPLOG.WriteLine("ConnectionMode changed       Value: " & APPMODEL.ConnectionMode.ToString)
    End Sub

    Private Sub chkUnicast_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUnicast.CheckedChanged
        If Not m_bFormLoaded Then Return
        APPMODEL.UseUnicast = chkUnicast.Checked
        If SettingsWritable() Then
            APPSETTINGS.UseUnicast = APPMODEL.UseUnicast
            ShowSettingSucceededStatus()
        End If
        MySTM.ApplyConnectionSettings()
        APPLOG.WriteLine("UseUnicast changed           Value: " & chkUnicast.Checked.ToString)
    End Sub

#End Region

#Region "Live stream"

    Private Sub rbStreamRate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbStreamRateBest.CheckedChanged, rbStreamRateHigh.CheckedChanged, rbStreamRateMedium.CheckedChanged, rbStreamRateLow.CheckedChanged, rbStreamRateMobile.CheckedChanged
        SaveStreamSetting(CType(sender, RadioButton), 6)
    End Sub

    Private Sub rbVideoInput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSVideo1.CheckedChanged, rbCompViaSvideo.CheckedChanged, rbComposite1.CheckedChanged, rbComposite2.CheckedChanged
        SaveStreamSetting(CType(sender, RadioButton), 27)
    End Sub

    Private Sub rbVideoSize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbVideoSizeD1.CheckedChanged, rbVideoSizeCIF.CheckedChanged, rbVideoSizeGCIF.CheckedChanged
        SaveStreamSetting(CType(sender, RadioButton), 14)
    End Sub

    Private Sub rbDeinterlace_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbDeinterlaceNone.CheckedChanged, rbDeinterlaceScale.CheckedChanged, rbDeinterlaceX.CheckedChanged
        SaveStreamSetting(CType(sender, RadioButton), 16)
    End Sub

    Private Sub rbNorm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNormPal.CheckedChanged, rbNormNTSC.CheckedChanged
        SaveStreamSetting(CType(sender, RadioButton), 22)
    End Sub

    Private Sub btnStreamersRefresh_ButtonMouseClick(ByVal sender As Object) Handles btnStreamersRefresh.ButtonMouseClick
        UpdateStreamServersList()
        MySTM.GetStreamServers()
    End Sub

    ''' <summary>
    ''' Adds a video streamer by its address; the state manager then asks it for its state.
    ''' </summary>
    Private Sub btnStreamServerAdd_ButtonMouseClick(ByVal sender As Object) Handles btnStreamServerAdd.ButtonMouseClick
        Dim sServer As String = InputBox(LOCAL.Text("PREFS_DLG_STREAMER_ADDRESS", "Give the address of the video streamer"), BRAND.THISAPPLICATION_NAME, "").Trim
        If sServer.Length = 0 Then Return
        AddStreamer(sServer)
    End Sub

    ''' <summary>
    ''' Changes the selected streamer's address: the old entry is removed and the new one added.
    ''' </summary>
    Private Sub btnStreamServerEdit_ButtonMouseClick(ByVal sender As Object) Handles btnStreamServerEdit.ButtonMouseClick
        If lstStreamers.SelectedItems.Count <> 1 Then Return
        Dim sOld As String = lstStreamers.SelectedItems(0).Text
        Dim sServer As String = InputBox(LOCAL.Text("PREFS_DLG_STREAMER_ADDRESS", "Give the address of the video streamer"), BRAND.THISAPPLICATION_NAME, sOld).Trim
        If sServer.Length = 0 OrElse sServer.Equals(sOld) Then Return
        MySTM.RemoveServerAddress(sOld)
        If SettingsWritable() Then APPSETTINGS.DeleteStreamer(sOld)
        AddStreamer(sServer)
    End Sub

    ''' <summary>
    ''' The streamer joins the settings' streamers, which the state manager controller reads back
    ''' as the known servers.
    ''' </summary>
    Private Sub AddStreamer(ByVal sServer As String)
        If SettingsWritable() Then
            APPSETTINGS.AddStreamer(sServer, "", "", True)
            ShowSettingSucceededStatus()
        End If
        APPLOG.WriteLine("Streamer added               Address: " & sServer)
        UpdateStreamServersList()
        MySTM.GetStreamServers()
    End Sub

#End Region

End Class
