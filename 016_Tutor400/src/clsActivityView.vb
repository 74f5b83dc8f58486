' Part of the activity view. It works out which audio sources a session may still choose while
' other sessions hold theirs. It also reacts to each session state change by driving the activity
' timer, the mixer line, the players, CD and DVD playback, video streaming and file collection.
' GetAvailableAudioSourceList reads only the application's session table. SessionStateChanged
' reads the source flags below and keeps its own state between calls in m_bPaused and
' m_bSessionInstructed. Because of that state, Active after Paused counts as a resume and not a
' fresh start. Paused or Stopped undo the session instruction only when Active actually sent it.
Imports System.IO

Imports GUICommon
Imports GUICommon.Enums

Imports Pridelio.Speech

Imports Tutor400.modMain


Partial Public MustInherit Class clsActivityView
    Implements IDisposable


    ''' <summary>
    ''' When Active begins fresh, with a file source and not after a pause, a running preview is
    ''' stopped and this flag is cleared.
    ''' </summary>
    Private m_bPreviewingFile As Boolean
    ''' <summary>
    ''' When True, a fresh Active start of a recording activity with no file source leaves the
    ''' session player open instead of closing it.
    ''' </summary>
    Private m_bClearingOldFileDenied As Boolean


    ''' <summary>
    ''' Gates the instruction of the audio source user, the clearing of monitored users and the
    ''' device routing on Active and Stopped.
    ''' </summary>
    Friend is_voip_source As Boolean
    ''' <summary>
    ''' Copied from APPMODEL.Connected on every state change; all device work in SessionStateChanged
    ''' depends on it.
    ''' </summary>
    Friend is_connection As Boolean
    ''' <summary>
    ''' Chooses the file-player path on Active and forces a session player stop on Paused and
    ''' Stopped.
    ''' </summary>
    Friend is_file_source As Boolean
    Friend is_file_source_possibly_modified As Boolean   ' used only in music and documentary production to know if file source may have modifications

    ''' <summary>
    ''' These flags pick the mixer recording line on Active for a VOIP source; a mic source is
    ''' handled alone, and all the others are tested independently in order.
    ''' </summary>
    Private is_ext_source As Boolean
    Private is_mic_source As Boolean
    Private is_cd_source As Boolean
    ''' <summary>
    ''' CD handling in every state runs only when this and is_cd_source are both True.
    ''' </summary>
    Private is_cdtrack_selected As Boolean
    Private is_dvd_source As Boolean
    Private is_videostream_source As Boolean
    Private is_tutor_player_source As Boolean
    Private is_tutor_pc_source As Boolean
    Private is_tts_source As Boolean

    ''' <summary>
    ''' Set by Paused and cleared by Stopped; on Active, True means resume, so a preview is not
    ''' stopped and the open player is not closed.
    ''' </summary>
    Private m_bPaused As Boolean
    ''' <summary>
    ''' Set after the session is instructed on Active; Paused and Stopped send the matching "off"
    ''' instruction only when it is True, then clear it, so the off instruction is sent at most
    ''' once.
    ''' </summary>
    Private m_bSessionInstructed As Boolean

    Friend WithEvents picActBG As PictureBox
    ''' <summary>
    ''' Its Tag, read with Val, is compared with STM command codes to learn whether a CD track is
    ''' playing.
    ''' </summary>
    Private WithEvents btnCDPlay As CmdButton.CmdButton
    Private WithEvents btnTTSSettings As CmdButton.CmdButton
    ''' <summary>
    ''' Holds the collection dialog only while it is shown during Stopped; it is disposed and reset
    ''' to Nothing right after.
    ''' </summary>
    Private WithEvents fCollectFiles As frmFileCollect
    ''' <summary>
    ''' Enabled on Active and Paused right after the background panel is disabled.
    ''' </summary>
    Friend WithEvents tmrDisableActivityButtons As System.Windows.Forms.Timer

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Retrieves list of available audio sources.
    ''' </summary>
    ''' <param name="ocurSes">Check if there is a similar source with current session, in that case it will be omited.</param>
    ''' ------------------------------------------------------------------------------------------
    Friend Function GetAvailableAudioSourceList(ocurSes As clsSession) As SortedList
        ' Maps each audio source ID to the first session found using it; later sessions with the
        ' same ID are skipped, so the Equals checks below test that first session.
        Dim liAvailableSource As New SortedList()
        Dim liCheckSource As New SortedList()
        ' Union of the source types blocked by sessions other than ocurSes; these are removed from
        ' the candidate list at the end.
        Dim liConflictingSource As New SortedList()

        For Each oSes As clsSession In APPMODEL.Sessions.Values
            If Not liAvailableSource.ContainsKey(CStr(oSes.AudioSource.ID)) Then liAvailableSource.Add(CStr(oSes.AudioSource.ID), oSes)
        Next

        ' Candidate list of all ten source types, keyed by ID string, with the AUDIOSOURCES entry
        ' as value; what is left of it is the result.
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_NONE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_NONE)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM)))
        liCheckSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)))

        ' Checked Iteams above
        ' Note: NONE, STUDENT, TUTOR, VIDEOSTREAM and EXTERNAL audio sources no need to check because not affect to each other

        'Check CD type Audio Source
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)), clsSession).Equals(ocurSes) Then
            ' Another session on CD blocks CD, EXTERNAL, FILE, TUTOR_PC, TUTOR_PLAYER and TTS.
            ' That leaves NONE, STUDENT, TUTOR and VIDEOSTREAM. If ocurSes is itself the CD
            ' session, nothing is blocked, so a session can keep its own source.
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)))
        End If

        'Check FILE type Audio Source
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)), clsSession).Equals(ocurSes) Then
            ' A FILE session held by another session blocks anything only when tutor media files
            ' are streamed; otherwise it restricts nothing.
            If APPMODEL.StreamTutorMediaFile Then
                ' can combine with student audio only
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)))
            End If
        End If


        'Check VIDEOSTREAM type Audio Source - no need to check because not affect to each other
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM)), clsSession).Equals(ocurSes) Then
        End If

        'Check EXTERNAL type Audio Source - no need to check because not affect to each other
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL)), clsSession).Equals(ocurSes) Then
        End If

        'Check TUTOR type Audio Source - no need to check because not affect to each other
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR)), clsSession).Equals(ocurSes) Then
        End If

        'Check TUTOR_PC type Audio Source
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC)), clsSession).Equals(ocurSes) Then
            ' Unlike CD, TUTOR_PC blocks neither EXTERNAL nor another TUTOR_PC.
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)))
        End If

        'Check TUTOR_PLAYER type Audio Source
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)), clsSession).Equals(ocurSes) Then
            ' TUTOR_PLAYER blocks a second TUTOR_PLAYER as well.
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)))
            liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)))
        End If

        'Check TTS type Audio Source
        If liAvailableSource.ContainsKey(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)) AndAlso Not CType(liAvailableSource(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)), clsSession).Equals(ocurSes) Then
            ' TTS follows the same rule as FILE, blocking only when tutor media files are
            ' streamed.
            If APPMODEL.StreamTutorMediaFile Then
                ' can combine with student audio only
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_CD)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_FILE)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER)))
                liConflictingSource.Add(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS), AUDIOSOURCES(CStr(AUDIOSOURCES.AUDIOSOURCETYPE_TTS)))
            End If
        End If

        ' Every blocked key is one of the candidates, so the guard only protects against a key
        ' missing from the candidate list.
        For Each psSource As String In liConflictingSource.Keys
            If liCheckSource.ContainsKey(psSource) Then liCheckSource.Remove(psSource)
        Next

        ' Example: another session uses TUTOR_PLAYER and streaming is off. CD, FILE, TUTOR_PLAYER
        ' and TTS are removed. The six left are NONE, STUDENT, EXTERNAL, TUTOR, TUTOR_PC and
        ' VIDEOSTREAM.
        Return liCheckSource
    End Function

    ''' <summary>
    ''' Every other session in Active state is consulted, and the result is True if any of them
    ''' reserves the mixer. Paused and stopped sessions
    ''' never count.
    ''' </summary>
    Private Function IsOngoingActivitiesUsingMixer() As Boolean
        For Each ses As clsSession In APPMODEL.Sessions.Values
            ' The view's own session is skipped. Paused and Stopped use this check to decide
            ' whether the mixer line may fall back to Mic.
            If Not ses.Equals(Session) AndAlso ses.State = SessionStates.Active AndAlso ses.AudioSource.ReserveMixer Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Overridable notification hooks; their base bodies are empty, so a derived view only reacts
    ''' if it overrides them.
    ''' </summary>
    Friend Overridable Sub StudentLeftSession(ByRef oStud As clsUser)
    End Sub

    Friend Overridable Sub StudentJoinedSession(ByVal oStud As clsUser)
    End Sub

    Friend Overridable Sub StudentCountChanged()
    End Sub

    Friend Overridable Sub ConnectionChanged(ByVal bConnected As Boolean)
    End Sub

    Friend Overridable Sub SessionStateChanged(iState As SessionStates)
        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("Session state changed        ID: " & Session.ID.ToString() & "  State: " & iState.ToString() & " = " & CInt(iState))
        End If

        ' Refreshed before the Select so each state acts on the current connection status.
        is_connection = APPMODEL.Connected

        Select Case iState
            Case SessionStates.Removing
                ' Removing stops the timer and reports its final elapsed time to the session tab
                ' view.
                ActivityTimer.Enabled = False
                'removing caused the update to wait four seconds (TIMERDIVISOR * 1000) after all students were connected
                ActivityTimer.Interval = 251
                APPVIEW.SesTabView.DurationChanged(ActivityTimer.Elapsed, Session)

            Case SessionStates.Active
                ' Active covers both a fresh start and a resume from Paused; m_bPaused tells them
                ' apart in the steps below.
                ActivityTimer.Enabled = True

                ' The background panel is disabled and the timer is started together, both on
                ' Active and on Paused.
                picActBG.Enabled = False
                tmrDisableActivityButtons.Enabled = True

                If is_connection Then
                    ' The session's recording line is set to Mic first; for a VOIP source that is
                    ' not a mic, MixerRecordingLine is set again further down.
                    MySTM.MixerRecordingLineSession(Session, MixerControl.StudyAudioDevice.Mic)

                    If is_voip_source Then
                        ' Starting a VOIP activity clears any monitored student and monitored
                        ' users.
                        If APPMODEL.MonitoredStudent IsNot Nothing Then
                            APPMODEL.MonitoredStudent = Nothing
                        End If
                        If APPMODEL.MonitoredUsers IsNot Nothing Then
                            APPMODEL.MonitoredUsers = Nothing
                        End If
                    End If

                    If Session.Activity.StudentPlayerVisibleWhenActivityStarted = BrandPridelio.TutorCommon.StudentPlayerVisibility.Shown Then
                        'UNHIDE STUDENT PLAYER WHEN STARTING AN ACTIVITY 
                        'Why? Nobody knows, let's keep it this way, it seems to work like that in AT300
                        'Administrator session start - change Tutor player mode to Show / Hide / Do not change in the activity
                        Session.RemoveSTMProperty("is_hidden", False)
                        Session.SetSTMProperty("is_hidden", False, True, False)
                    End If
                    If Session.Activity.StudentPlayerVisibleWhenActivityStarted = BrandPridelio.TutorCommon.StudentPlayerVisibility.Hidden Then
                        'HIDE STUDENT PLAYER WHEN STARTING AN ACTIVITY IF OPTION IS SET TO HIDDEN; PREVIOUSLY THIS FEATURE (HIDE) WAS NEVER WORKING IN THIS SOFTWARE
                        'Administrator session start - change Tutor player mode to Show / Hide / Do not change in the activity
                        Session.RemoveSTMProperty("is_hidden", False)
                        Session.SetSTMProperty("is_hidden", True, True, False)
                    End If

                    'get ready to play
                    If is_file_source Then

                        ' Only on a fresh start; after a pause, the preview flag is left as it is.
                        If Not m_bPaused AndAlso m_bPreviewingFile Then
                            MySTM.PlayerStop(False)
                            m_bPreviewingFile = False
                        End If

                        ' In streaming mode, a fresh start closes the player left open by earlier
                        ' playback. If the session file cannot be opened in its own player, the
                        ' STM player is started instead.
                        If APPMODEL.StreamTutorMediaFile Then
                            'previous opened file player is closed when start playing another activity's file
                            If Not m_bPaused Then MySTM.PlayerClose(Session)
                            If Not OpenSessionAudioFileToOwnPlayer() Then
                                MySTM.PlayerStart()
                            End If
                        Else
                            'when audio filenames are different, tutor's player should start playing immediately...(because students don't have the file)	
                            is_file_source_possibly_modified = Session.Activity.RecordStudentTrack OrElse Session.Activity.RecordMasterTrack
                            ' In non-streaming mode, playback starts only with AutoPlay, on both
                            ' the STM player for the session and the view's own player.
                            If Session.Activity.AutoPlay Then
                                MySTM.PlayerStart(Session)
                                PlaySessionAudioFileWithOwnPlayer()
                            End If
                        End If
                    Else
                        ' A recording activity without a file source closes the session player
                        ' only on a fresh start, and only when clearing the old file was not
                        ' denied.
                        If Session.Activity.RecordStudentTrack Or Session.Activity.RecordMasterTrack Then
                            If Not m_bPaused AndAlso Not m_bClearingOldFileDenied Then MySTM.PlayerClose(Session)
                        End If
                    End If

                    'tutor pc audio source and session starts
                    If is_voip_source Then
                        If is_mic_source Then
                            ' The Mic line is set only when this workstation is the session's
                            ' audio source user.
                            If Session.AudioSourceUser Is MYWORKSTATION Then MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Mic
                        Else
                            If is_ext_source Then MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Ext
                            If is_cd_source And is_cdtrack_selected Then
                                ' With CD streaming, a track already marked play-track is stopped.
                                ' Without streaming, the mixer takes the CD line instead. In both
                                ' cases the current track is then played if the button Tag shows
                                ' the play state.
                                If APPMODEL.StreamCD Then
                                    If Val(btnCDPlay.Tag) = Stm.STMCOMMAND.CDS_CD_PLAY_TRACK Then CDPlayerStopCurrentTrack()
                                Else
                                    MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Cd
                                End If
                                If Val(btnCDPlay.Tag) = Stm.STMCOMMAND.CDS_STATE_PLAY Then CDPlayerPlayCurrentTrack()
                            End If
                            If is_dvd_source Then
                                ' DVD, tutor player and tutor PC sources all use the Cd mixer
                                ' line.
                                MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Cd
                                MySTM.DVDPlayerPlay()
                            End If
                            If is_tutor_player_source Then MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Cd
                            If is_tutor_pc_source Then MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Cd
                        End If
                        ' Instructing the audio source user and setting the flag go together, so
                        ' Paused and Stopped can undo exactly this call.
                        MySTM.SessionInstruct(Session, Session.AudioSourceUser, True, True)
                        m_bSessionInstructed = True
                    End If

                    If is_videostream_source Then
                        ' The wait message is shown and the wait completes before the stream is
                        ' started.
                        ShowWaitMessage(LOCAL.Text("SES_STARTING_VIDEOSTREAM", "Starting video stream, please wait..."), APPVIEW, True)
                        WaitWhileStreamingToTutor()
                        MySTM.StreamStart(Session, Session.SelectedVideoStream)
                    End If

                    If Session.Activity.RecordStudentTrack Then
                        ' Recording the student track starts own-voice recording for the session.
                        MySTM.PlayerRecOwnVoice(Session)
                    End If

                    'THE FOLLOWING IS AN EXPERIMENT
                    If is_tts_source Then
                        ' TTS settings are locked while the activity runs and unlocked again on
                        ' Stopped.
                        btnTTSSettings.Enabled = False
                    End If

                End If  'connected


                ' The duration is reported whether or not the view is connected.
                APPVIEW.SesTabView.DurationChanged(ActivityTimer.Elapsed, Session)

            Case SessionStates.Paused
                ActivityTimer.Enabled = False

                picActBG.Enabled = False
                tmrDisableActivityButtons.Enabled = True

                If is_connection Then
                    If is_file_source Then
                        ' Both the session's player and the general player are stopped, passing
                        ' True here, unlike the False passed on Stopped.
                        MySTM.PlayerStop(Session, True)
                        MySTM.PlayerStop(True)
                    End If

                    ' Clearing the flag here stops Stopped from sending the off instruction a
                    ' second time.
                    If m_bSessionInstructed Then
                        MySTM.SessionInstruct(Session, Session.AudioSourceUser, False)
                        m_bSessionInstructed = False
                    End If

                    If (is_cd_source And is_cdtrack_selected) Then
                        ' The CD is paused only when the button Tag shows play-track.
                        If Val(btnCDPlay.Tag) = Stm.STMCOMMAND.CDS_CD_PLAY_TRACK Then CDPlayerPauseCurrentTrack()
                    End If

                    If is_dvd_source Then MySTM.DVDPlayerPause()

                    ' Own-voice recording stops with True on Paused and with False on Stopped.
                    If Session.Activity.RecordStudentTrack Then MySTM.PlayerRecOwnVoiceStop(Session, True)

                    ' The Mic line is restored only when no other active session reserves the
                    ' mixer.
                    If Not IsOngoingActivitiesUsingMixer() Then
                        MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Mic
                    End If
                End If


                ' The pause flags are set even when disconnected, so the next Active is treated as
                ' a resume.
                ActivityTimer.Paused = True
                m_bPaused = True

            Case SessionStates.Stopped
                ActivityTimer.Enabled = False

                If is_connection Then
                    ' VOIP cleanup undoes the instruction from Active, then stops CD or DVD
                    ' playback and re-enables the CD controls.
                    If is_voip_source Then
                        If m_bSessionInstructed Then
                            MySTM.SessionInstruct(Session, Session.AudioSourceUser, False)
                            m_bSessionInstructed = False
                        End If

                        If (is_cd_source And is_cdtrack_selected) Then
                            ' With CD streaming, the wait message is closed before the track is
                            ' stopped.
                            If (APPMODEL.StreamCD()) Then
                                CloseWaitMessage()
                            End If
                            If Val(btnCDPlay.Tag) = Stm.STMCOMMAND.CDS_CD_PLAY_TRACK Then
                                CDPlayerStopCurrentTrack()
                            End If
                            CDControlsEnable(True)
                        End If

                        If is_dvd_source Then MySTM.DVDPlayerStop()
                    End If

                    If Session.Activity.RecordStudentTrack Then
                        MySTM.PlayerRecOwnVoiceStop(Session, False)
                    End If

                    ' The session player stops for any recording, collecting or free-record
                    ' activity and for any file source.
                    If (Session.Activity.RecordStudentTrack Or Session.Activity.RecordMasterTrack Or Session.Activity.FreeRecord) Or (is_file_source) Then
                        MySTM.PlayerStop(Session, False)
                    End If

                    'also stop sound if student audio is playing
                    If Not is_videostream_source AndAlso Session.AudioSource.ReservePlayer Then MySTM.PlayerStop(False)

                    If APPMODEL.RecordingEnabled Then
                        ' Collection runs only with recording enabled, an activity that records or
                        ' collects files, and at least one accepted user.
                        If (Session.Activity.RecordStudentTrack Or Session.Activity.CollectStudentTrack Or Session.Activity.CollectOtherTypes) AndAlso Session.Controller.GetAcceptedUsersCount() > 0 Then
                            'Don't allow aptest/tem test/content exercise report to be collected if no students have accepted participation
                            If Not (Session.ActivityType = GUIActivityTypes.AudioCollect AndAlso Session.Controller.GetAcceptedInterpretersCount() = 0) Then
                                ' Outside a system test, the dialog is always shown and not
                                ' automatic. During a test, the test window decides both whether
                                ' it is shown and whether it runs automatically.
                                Dim bNeedToCollect As Boolean = True
                                Dim bNeedToAutoCollect As Boolean = False
                                If APPMODEL.SystemTestActive Then
                                    bNeedToCollect = APPVIEW.SystemTestWindow.CollectEnabled
                                    bNeedToAutoCollect = bNeedToCollect
                                End If
                                If bNeedToCollect Then
                                    ' The collection path is locked when the collection folder is
                                    ' not editable.
                                    fCollectFiles = New frmFileCollect With {.CollectPathLocked = Not APPMODEL.CollectionFolderEditable}
                                    With fCollectFiles
                                        .Owner = APPVIEW
                                        .Session = Session
                                        ' The activity type picks the collection kind; TEM tests
                                        ' force automatic collection even outside a system test.
                                        Select Case Session.Activity.Type
                                            Case GUIActivityTypes.AptAudioCollect
                                                .CollectType = frmFileCollect.FileCollectType.APTestFile
                                            Case GUIActivityTypes.MMCEar
                                                .CollectType = frmFileCollect.FileCollectType.StudentMasterAudioFile
                                            Case GUIActivityTypes.TemTest, GUIActivityTypes.TemTemTest
                                                .CollectType = frmFileCollect.FileCollectType.TEMTestFile
                                                bNeedToAutoCollect = True
                                            Case GUIActivityTypes.ContentExercise
                                                .CollectType = frmFileCollect.FileCollectType.ContentExerciseReport
                                            Case GUIActivityTypes.PhoneticPronounceFile
                                                .CollectType = frmFileCollect.FileCollectType.PronounceFiles
                                            Case GUIActivityTypes.PhoneticFreeRecord
                                                .CollectType = frmFileCollect.FileCollectType.GroupAudioFileFreeRecording
                                            Case GUIActivityTypes.ScreenViewing
                                                .CollectType = frmFileCollect.FileCollectType.ScreenRecording
                                            Case Else
                                                ' student track is collected dialog
                                                .CollectType = frmFileCollect.FileCollectType.StudentAudioFile
                                        End Select
                                        .AutoCollect = bNeedToAutoCollect
                                        ' The dialog is placed near the center of the main view.
                                        ' Example: Top 100 and Height 800 give 100 + 400 - 40 =
                                        ' 460.
                                        .Top = CInt(APPVIEW.Top + APPVIEW.Height / 2 - 40)
                                        .Left = CInt(APPVIEW.Left + APPVIEW.Width / 2 - 30)
                                        ' After the modal dialog closes, its session is detached,
                                        ' the chosen path is stored as the last collection path,
                                        ' and the form is disposed and released.
                                        .ShowDialog()
                                        .Session = Nothing
                                        APPMODEL.LastCollectionPath = .SelectedCollectionPath
                                        .Dispose()
                                    End With
                                    fCollectFiles = Nothing
                                End If
                            End If
                        End If
                    End If

                    If is_videostream_source Then
                        ' The wait message is shown before the video stream is stopped.
                        ShowWaitMessage(LOCAL.Text("SES_STOPPING_VIDEOSTREAM", "Stopping video stream, please wait..."), APPVIEW, True)
                        MySTM.StreamStop(Session)
                    End If

                    ' As on Paused, the line returns to Mic only when no other active session
                    ' reserves the mixer.
                    If Not IsOngoingActivitiesUsingMixer() Then
                        MySTM.MixerRecordingLine = MixerControl.StudyAudioDevice.Mic
                    End If

                    'THE FOLLOWING IS AN EXPERIMENT
                    If is_tts_source Then
                        btnTTSSettings.Enabled = True
                    End If
                End If

                ' Clearing the pause flags makes the next Active a fresh start; this happens even
                ' when disconnected.
                ActivityTimer.Paused = False
                m_bPaused = False
        End Select

    End Sub
End Class
