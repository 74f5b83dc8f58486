' Prepares the session's selected media source before an activity starts, and checks, closes or
' reopens the media files held by student players, asking the user for confirmation where
' recordings or other files would be lost. IsAudioSourceReady is the entry point: it ends active
' calls, clears monitoring, then branches on the session's audio source type. For a distributed
' file it runs ConfirmStudentFileCloseAndOpen, fills m_oSessionAudioFile, and calls
' CloseAndOpenCurrentAudioFileToStudents, which chains WaitForAllAudiofilesClosed into
' WaitForAllAudiofilesOpened and WaitLoopForAudioFileOpen. The wait methods block the caller by
' polling the controller's count of users with the file open, sleeping in 100 ms steps and pumping
' messages so the window stays responsive. m_bVideoStreamSelected is shared between
' SelectVideoStreamSource, which sets it, and IsAudioSourceReady, which reads it to decide whether
' to ask for a stream again.
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports CmdButton
Imports GUICommon
Imports NCommon
Imports TTSLib

Imports Microsoft.Win32

Partial Public MustInherit Class clsActivityView
    Implements IDisposable

    Private Const m_offsetX As Integer = 15

    ''' <summary>
    ''' Nothing means there is no CD track to play, and IsAudioSourceReady then refuses a CD source
    ''' with a message.
    ''' </summary>
    Private m_oCurrentCDTrack As clsCDTrack
    ''' <summary>
    ''' When False and the source is DVD, IsAudioSourceReady shows the "no DVD" message and returns
    ''' False; when True, a DVD source falls through to the final Return True.
    ''' </summary>
    Private m_bDVDinPlayer As Boolean
    ''' <summary>
    ''' Set True by SelectVideoStreamSource on a successful selection, and cleared only when a
    ''' selection is cancelled with bKeepExisting False.
    ''' </summary>
    Private m_bVideoStreamSelected As Boolean


    ''' <summary>
    ''' Asks the session's players to close their file, then polls in rounds of about one second
    ''' until no user has the audio file open. After each unsuccessful round it sends another close
    ''' to each accepted user whose player state is not File_Closed. It returns False once the
    ''' accumulated wait reaches WAITUNTIME (10000), which takes ten rounds of 1000.
    ''' </summary>
    Private Function WaitForAllAudiofilesClosed() As Boolean
        ' Static, so it survives between calls; both exit paths reset it to 0 so the next call
        ' starts counting from zero.
        Static iWaitTime As Integer
        Dim iUsersCount As Integer
        Dim bWaiting As Boolean = True
        Dim bAllClosed As Boolean = True

        MySTM.PlayerClose(Session)
        Dim sleepTimeout As Integer = 1000
        ' 1000 / 10 = 100, so the inner loop runs iMonCnt = 100, 200, ... 1000, which is ten polls
        ' with a 100 ms sleep between them, roughly one second per round.
        Dim loopCount As Integer = CType((sleepTimeout / 10), Integer)

        Dim WAITUNTIME As Integer = 10000

        Do While bWaiting
            ' Added before polling, so the tenth round brings it to 10000 and the timeout check
            ' fires after that round if users still have the file open.
            iWaitTime += sleepTimeout
            iUsersCount = 0

            For iMonCnt As Integer = loopCount To sleepTimeout Step loopCount
                iUsersCount = Session.Controller.GetUsersCountWhoHasAudioFileOpen
                If iUsersCount = 0 Then
                    Exit For
                Else
                    System.Threading.Thread.Sleep(loopCount)
                    ' Pumps the message queue so the window keeps repainting during the blocking
                    ' wait.
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next

            ' A zero count ends the loop before the timeout check, so success in the tenth round
            ' still counts as success.
            If iUsersCount = 0 Then
                APPLOG.WriteLine("Closed audiofile session     ID: " & Session.ID)
                iWaitTime = 0
                Exit Do
            Else
                For Each oUser As clsUser In APPMODEL.UsersList.Values
                    If oUser.Accepted Then
                        If Session.Controller.GetUserPlayerFileState(oUser) <> TEventCallback.File_Closed Then
                            MySTM.PlayerClose(oUser)
                        End If
                    End If
                Next
            End If

            ' Timeout
            If iWaitTime >= WAITUNTIME Then
                APPLOG.WriteLine("Timeout occured when waiting for audio file closings of session ID: " & Session.ID)
                iWaitTime = 0
                bWaiting = False
                bAllClosed = False
            End If
        Loop

        Return bAllClosed

    End Function

    ''' <summary>
    ''' Opens m_oSessionAudioFile to the students and waits for it. In the launch-when-copied mode,
    ''' a file already listed in Session.FileLaunchCollection sets bWaitForCopyingReady and returns
    ''' True without waiting, and the caller then leaves its wait message open. IsAudioSourceReady
    ''' sets LaunchFileWhenCopied to False, so along that path the property-writing branch is used.
    ''' </summary>
    Private Function WaitForAllAudiofilesOpened(ByRef bWaitForCopyingReady As Boolean) As Boolean
        Dim bAllOpened As Boolean = True
        If m_oSessionAudioFile.LaunchFileWhenCopied Then
            MySTM.OpenFileToSessionPlayers(Session, m_oSessionAudioFile.FileWinFullName, TEventCallback.None, False)
            If Session.FileLaunchCollection.ContainsKey(m_oSessionAudioFile.FileWinFullName) Then
                bWaitForCopyingReady = True
            Else
                bWaitForCopyingReady = False
                ' The "opening file" message is shown only when m_bNewFileOpened is True;
                ' IsAudioSourceReady resets it to False beforehand.
                bAllOpened = WaitLoopForAudioFileOpen(m_bNewFileOpened)
            End If
        Else
            ' A file on a UNC path is handed to players by its Windows full name; otherwise by the
            ' share name with prefix.
            If m_oSessionAudioFile.FileInUNCPath Then
                APPLOG.WriteLine("<- PlayerOpen  session       ID: " & Session.ID.ToString & "  File: " & m_oSessionAudioFile.FileWinFullName & "  PostCommand: " & TEventCallback.None.ToString)
                ' The post command is written before fileinfo, in the same order
                ' CloseAndOpenCurrentAudioFileToStudents uses when no students are accepted.
                Session.SetSTMProperty("player/file/post_command", TEventCallback.None, False, False)
                Session.SetSTMProperty("player/file/fileinfo", m_oSessionAudioFile.FileWinFullName, False, False)
            Else
                APPLOG.WriteLine("<- PlayerOpen  session       ID: " & Session.ID.ToString & "  File: " & m_oSessionAudioFile.FileShareNameWithPrefix & "  PostCommand: " & TEventCallback.None.ToString)
                Session.SetSTMProperty("player/file/post_command", TEventCallback.None, False, False)
                Session.SetSTMProperty("player/file/fileinfo", m_oSessionAudioFile.FileShareNameWithPrefix, False, False)
            End If
            bAllOpened = WaitLoopForAudioFileOpen(False)
        End If

        Return bAllOpened
    End Function

    ''' <summary>
    ''' Polls every 100 ms until the number of users with the audio file open reaches the
    ''' accepted-user count taken once at the start. It gives up after 100 polls, about ten seconds.
    ''' With no accepted users it returns True at once and skips the start button update at the end.
    ''' </summary>
    Private Function WaitLoopForAudioFileOpen(ByVal bShowOpenMsg As Boolean) As Boolean
        Dim bWaiting As Boolean = True
        Dim bAllOpened As Boolean = True

        ' Static like iWaitTime above; reset to 0 on both success and timeout so each call gets
        ' the full 100 polls.
        Static iCounter As Integer = 0

        Dim iUsersCount As Integer
        If bShowOpenMsg Then
            ShowWaitMessage(LOCAL.Text("ACT_OPENING_FILE", "Opening file to students, please wait..."), APPVIEW)
        End If

        iUsersCount = Session.Controller.GetAcceptedUsersCount()
        If iUsersCount <> 0 Then
            Do While bWaiting
                iCounter += 1
                System.Threading.Thread.Sleep(100)
                ' Messages are pumped only when running on the window's own thread.
                If Not APPVIEW.InvokeRequired Then
                    'EXCEPTION -> OnGotFocus...
                    System.Windows.Forms.Application.DoEvents()
                End If

                ' Compared with >= because the accepted count is a snapshot and more users may
                ' open the file while waiting.
                If Session.Controller.GetUsersCountWhoHasAudioFileOpen() >= iUsersCount Then
                    APPLOG.WriteLine("Reopened audiofile session   ID: " & Session.ID)
                    iCounter = 0
                    bWaiting = False
                End If

                If iCounter = 100 Then
                    APPLOG.WriteLine("Timeout occured when waiting for audio file openings of session ID: " & Session.ID)
                    iCounter = 0
                    bWaiting = False
                    bAllOpened = False
                End If
            Loop
        Else
            Return True
        End If

        ' Reached only after an actual wait, whether it succeeded or timed out.
        btnStartActivity.Enabled = is_connection
        Return bAllOpened

    End Function

    ''' <summary>
    ''' Ends the all-call and the session call, each only if it is active.
    ''' </summary>
    Public Sub EndActiveCalls()
        If MySTM.is_all_call() Then
            MySTM.AllCall(False)
        End If

        If Session.is_session_call Then
            MySTM.SessionCall(Session, False)
        End If
    End Sub


    ''' <summary>
    ''' Returns True when the session's media source can be used to start the activity, and False
    ''' when the user cancels a confirmation or the source is unavailable. It has side effects
    ''' before any check: active calls are ended and student monitoring is cleared.
    ''' </summary>
    Public Function IsAudioSourceReady() As Boolean
        EndActiveCalls()

        If Not APPMODEL.MonitoredStudent Is Nothing Then
            APPMODEL.MonitoredStudent = Nothing
        End If

        If Not APPMODEL.MonitoredUsers Is Nothing Then
            APPMODEL.MonitoredUsers = Nothing
        End If

        ' File and TTS sources take one of two routes: streaming the tutor's media file, or
        ' distributing the file to the student players.
        If Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_FILE Or Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_TTS Then
            ' In streaming mode three checks run in order, and a cancel in any of them returns
            ' False.
            If APPMODEL.StreamTutorMediaFile Then
                If Not IsStudentPlayersReadyForRecording() Then
                    Return False
                End If
                If IsStudentsPlayingAudioFile() Then
                    If Not ConfirmStudentFileCloseBeforeRecording(False, True) Then
                        Return False
                    End If
                End If
                ' This confirmation passes bCheckRecordings True, so it is skipped when the
                ' activity records neither master nor student track.
                If IsFilesOpenInPlayers() Then
                    If Not ConfirmStudentFileCloseBeforeRecording(True, False) Then
                        Return False
                    End If
                End If
                Return True
            ElseIf Session.AudioSourceFile IsNot Nothing Then
                Static sCurrentFile As String = ""

                Dim bSourceFileIsUNC As Boolean
                Dim sDirectoryPath As String = ""
                Dim bNoStudsReceivedFiles As Boolean
                Dim bWaitForCopyingReady As Boolean

                ' The ByRef value holds ConfirmStudentFileCloseAndOpen's bOpenFile result, True
                ' when the user agreed to reopen, and is passed on as the reopen flag below.
                If Not ConfirmStudentFileCloseAndOpen(Session.AudioSourceFile.Name, bNoStudsReceivedFiles) Then
                    Return False
                End If

                ' The UNC result decides which file name WaitForAllAudiofilesOpened and
                ' CloseAndOpenCurrentAudioFileToStudents write to the players.
                bSourceFileIsUNC = clsAppController.IsUNCPath(Session.AudioSourceFile.Directory.FullName, sDirectoryPath)
                With m_oSessionAudioFile
                    .FileWinFullName = Session.AudioSourceFile.FullName
                    .FileInUNCPath = bSourceFileIsUNC
                    .ShareName = "SessionFiles"
                    ' False here makes WaitForAllAudiofilesOpened write the player properties
                    ' rather than launch after copying.
                    .LaunchFileWhenCopied = False
                End With

                m_bNewFileOpened = False

                ' bWaitForCopyingReady is passed as the ByRef bNoStuds parameter, so it becomes
                ' True when there are no accepted users; it is not read afterwards in this method.
                If Not CloseAndOpenCurrentAudioFileToStudents(bWaitForCopyingReady, bNoStudsReceivedFiles) Then
                    APPVIEW.AppStatusWrite(LOCAL.Text("SES_DLG_OPENING_FAILED", "Opening media file to students failed"))
                    MessageBox.Show(LOCAL.Text("SES_DLG_OPENING_FAILED", "Opening media file to students failed!") & _
                                                vbNewLine & vbNewLine & LOCAL.Text("SES_DLG_FILE", "File: ") & " " & m_oSessionAudioFile.FileName, _
                                                BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, _
                                                MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, _
                                                LOCAL.MessageBoxOption)

                    ' Closes the wait message that the reopen path may have left open.
                    CloseWaitMessage()

                    Return False

                Else
                    sCurrentFile = Session.AudioSourceFile.FullName
                    Return True
                End If

            End If
        End If

        ' A video stream starts only if the stream server is ready. With a stream already
        ' selected, the user is asked to reselect and confirm only when it is a live source whose
        ' file exists on the server; otherwise bStartVideoStream stays True with no dialog. With
        ' no stream selected, the user must select one and answer Yes.
        If Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM Then
            Dim result As DialogResult
            Dim bStartVideoStream As Boolean
            If APPMODEL.Controller.IsVideoServerReady(APPMODEL.VideoStreamServer) Then
                bStartVideoStream = True
                If m_bVideoStreamSelected Then
                    Dim sSourceType As String = CStr(Session.SelectedVideoStream(Streamer.Properties.StreamType))
                    If sSourceType IsNot Nothing AndAlso sSourceType.Equals(Streamer.HttpTexts.Values.Source.Live) Then
                        Dim sFile As String = CStr(Session.SelectedVideoStream(Streamer.Properties.Filename))
                        If sFile IsNot Nothing Then
                            sFile = sFile.Trim

                            If clsAppController.FileExistsInStreamServer(APPMODEL.VideoStreamServer, sFile) Then
                                SelectVideoStreamSource(True, result)
                                ' Checks the dialog result instead of the return value, because
                                ' the return value would still be True after a cancel with
                                ' bKeepExisting True.
                                If result = DialogResult.OK Then
                                    bStartVideoStream = MessageBox.Show(LOCAL.Text("ACT_DLG_START_ACT", "Start the activity?"), BRAND.THISAPPLICATION_NAME, _
                                                                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, _
                                                                MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes
                                Else
                                    bStartVideoStream = False
                                End If
                            End If
                        End If
                    End If
                Else
                    If SelectVideoStreamSource(True, result) Then
                        bStartVideoStream = MessageBox.Show(LOCAL.Text("ACT_DLG_START_ACT", "Start the activity?"), BRAND.THISAPPLICATION_NAME, _
                                                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, _
                                                            MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes
                    Else
                        bStartVideoStream = False
                    End If

                End If
            Else
                bStartVideoStream = False
            End If

            If bStartVideoStream Then
                ' The workstation's own stream is stopped only when the activity will start.
                MySTM.StreamStop(MYWORKSTATION)
            End If
            Return bStartVideoStream

        ElseIf Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR Or Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL Then
            Return IsStudentPlayersReadyForRecording()

        ElseIf Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER Then
            If Not IsStudentPlayersReadyForRecording() Then
                Return False
            End If

            ' An empty current file name means no tutor player file has been chosen yet, so the
            ' user is asked to pick one.
            If m_sCurrentTutorPlayerFile.Length = 0 Then
                Return SelectAndOpenTutorPlayerFile()
            Else
                Return OpenTutorPlayer(m_sCurrentTutorPlayerFile)
            End If

        ElseIf Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_DVD AndAlso Not m_bDVDinPlayer Then
            MessageBox.Show(LOCAL.Text("ACT_DLG_NO_DVD_1", "No DVD or DVD player is not installed.") & vbCrLf & _
                            LOCAL.Text("ACT_DLG_NO_DVD_2", "Please insert DVD to continue."), BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        ElseIf Session.AudioSource.ID = AUDIOSOURCES.AUDIOSOURCETYPE_CD Then
            If m_oCurrentCDTrack Is Nothing Then
                MessageBox.Show(LOCAL.Text("ACT_DLG_NO_CD", "No CD in the CD player. Please insert CD to continue."), BRAND.THISAPPLICATION_NAME, _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                Return False
            Else
                Return IsStudentPlayersReadyForRecording()
            End If
        Else
            ' Reached by any other source type, by a DVD source with a disc present, and by a file
            ' or TTS source that is not streamed and has no AudioSourceFile.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sets the session's video stream. With the local video server it takes the server URI as the
    ''' stream name without a dialog. Otherwise it shows frmVideoStreamSelect modally; on OK the
    ''' label shows the chosen name, and on cancel the old label is restored if bKeepExisting is
    ''' True, or the selection is cleared. The Finally block clears APPMODEL.VideoStreamSelectView
    ''' on every path.
    ''' </summary>
    Private Function SelectVideoStreamSource(ByVal bKeepExisting As Boolean, ByRef oDialogResult As DialogResult) As Boolean
        Dim lastText As String

        Try
            If clsAppController.IsLocalVideoServerSelected() Then
                Dim sStreamName As String = CStr(APPMODEL.VideoStreamServer.Server(Streamer.Properties.URI))
                lblSelectedMedia.Text = sStreamName
                ttip.SetToolTip(lblSelectedMedia, lblSelectedMedia.Text)
                Session.SelectedVideoStream(MySTM.STREAM_GUINAME) = sStreamName
                btnPreviewVideoStream.Enabled = True
                m_bVideoStreamSelected = True
                oDialogResult = DialogResult.OK
                Return True
            Else
                lastText = lblSelectedMedia.Text
                lblSelectedMedia.Text = LOCAL.Text("SES_SELECTING_STREAM", "Selecting video stream...")

                Dim frmSelect As New frmVideoStreamSelect
                frmSelect.Target = APPMODEL.ActiveSession
                ' Places the dialog 10 px to the right of the session background picture and 230
                ' px below its top, measured from the main window's corner.
                frmSelect.Location = New System.Drawing.Point(APPVIEW.Left + APPMODEL.ActiveSession.View.picSesBG.Width + 10, _
                                                                    APPVIEW.Top + APPMODEL.ActiveSession.View.picSesBG.Top + 230)
                With frmSelect
                    .BringToFront()
                    .Owner = APPVIEW
                End With

                APPMODEL.VideoStreamSelectView = frmSelect
                APPVIEW.SendToBack()

                If frmSelect.ShowDialog() = DialogResult.OK Then
                    oDialogResult = DialogResult.OK
                    Dim sStreamName As String = CStr(Session.SelectedVideoStream(MySTM.STREAM_GUINAME))
                    ' Falls back to the audio source name when the dialog stored no stream name.
                    If sStreamName Is Nothing Then
                        sStreamName = Session.AudioSource.Name
                    End If
                    lblSelectedMedia.Text = sStreamName
                    ttip.SetToolTip(lblSelectedMedia, lblSelectedMedia.Text)
                    btnPreviewVideoStream.Enabled = True

                    APPLOG.WriteLine("Session audio source set     ID: " & Session.ID.ToString & "  Source = Videostream: " & lblSelectedMedia.Text)
                    APPVIEW.AppStatusWrite(LOCAL.Text("SES_MEDIASOURCE_SETTO", "Media source set to") & " " & lblSelectedMedia.Text, True)


                    m_bVideoStreamSelected = True
                Else
                    oDialogResult = DialogResult.Cancel
                    APPVIEW.TopMost = False
                    APPLOG.WriteLine("Selecting VideoStreamSource to session CANCELED")
                    APPVIEW.AppStatusWrite(LOCAL.Text("SES_MEDIASOURCE_SET_CANCELED", "Setting media source canceled"), True)

                    If bKeepExisting Then
                        lblSelectedMedia.Text = lastText
                    Else
                        ttip.SetToolTip(lblSelectedMedia, LOCAL.Text("SES_TTIP_SELECT_STREAM", "Select video stream by clicking Change button"))
                        lblSelectedMedia.Text = ""
                        btnPreviewVideoStream.Enabled = False
                        m_bVideoStreamSelected = False
                    End If
                End If

                APPVIEW.SendToBack()
                APPVIEW.BringToFront()
                APPVIEW.Refresh()
                frmSelect.Dispose()
            End If
            ' Returns the field, not the dialog result: a cancel with bKeepExisting True after an
            ' earlier selection returns True while oDialogResult is Cancel.
            Return m_bVideoStreamSelected

        Finally
            APPMODEL.VideoStreamSelectView = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks the user before clearing student files. It returns True without asking when
    ''' bCheckRecordings is set and the activity records neither track. On OK it closes all files
    ''' and adds a one-second pause only if closing succeeded. It returns False only on cancel, so a
    ''' close timeout still counts as ready.
    ''' </summary>
    Private Function ConfirmStudentFileCloseBeforeRecording(ByVal bCheckRecordings As Boolean, ByVal bPlaying As Boolean) As Boolean
        Dim oDialogResult As DialogResult
        Dim sMessage As String

        If bCheckRecordings _
            AndAlso (Not Session.Activity.RecordMasterTrack And Not Session.Activity.RecordStudentTrack) Then
            Return True
        End If

        APPLOG.WriteLine("Some of the student players has file open/playing -> Info to user.")

        If bPlaying Then
            sMessage = LOCAL.Text("ACT_DLG_OPENINFO_1", "Some of the students are playing a media file. New file should be opened to students to avoid mixed audios!") & vbCrLf & _
                            LOCAL.Text("ACT_DLG_CONTINUE_Q", "Would you like to continue?")
        Else
            sMessage = LOCAL.Text("ACT_DLG_OPENINFO_2", "Some of the student players has a media file open. New file will be opened to students for recordings.") & vbCrLf & _
                            LOCAL.Text("ACT_DLG_CONTINUE_Q", "Would you like to continue?")
        End If
        oDialogResult = MessageBox.Show(sMessage, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, _
                                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        If oDialogResult = DialogResult.Cancel Then
            APPLOG.WriteLine("User canceled operation")
            Return False
        ElseIf oDialogResult = DialogResult.OK Then
            APPLOG.WriteLine("Clearing files from students")
            ShowWaitMessage(LOCAL.Text("ACT_STATUS_CLEARING", "Clearing student temporary audio files, please wait..."), APPVIEW, True)
            If WaitForAllAudiofilesClosed() Then
                System.Threading.Thread.Sleep(1000)
            End If
            CloseWaitMessage()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs two checks in order: students currently recording, then a student file differing from
    ''' sSourceFile or the source possibly being modified. OK on the first prompt returns at once
    ''' with bOpenFile True and skips the second check. When neither prompt appears, bOpenFile is
    ''' False. Only a cancel returns False.
    ''' </summary>
    Private Function ConfirmStudentFileCloseAndOpen(ByVal sSourceFile As String, ByRef bOpenFile As Boolean) As Boolean
        Dim oDialogResult As DialogResult

        APPLOG.WriteLine("Checking student player files before starting activity")

        If IsStudentsRecording() Then
            APPLOG.WriteLine("Some of the student players are recording -> Info to user.  Source file: " & sSourceFile)
            oDialogResult = MessageBox.Show(LOCAL.Text("ACT_DLG_OPENINFO_3", "Some of the students are currently recording own voice. Starting activity reopens selected media file to students and recordings will be lost.") & vbCrLf & _
                                            LOCAL.Text("ACT_DLG_REOPENFILE_Q", "Would you like to reopen the source file to students?") & _
                                            vbNewLine & vbNewLine & LOCAL.Text("ACT_DLG_FILE", "File: ") & " " & sSourceFile, BRAND.THISAPPLICATION_NAME, _
                                            MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, _
                                            LOCAL.MessageBoxOption)
            If oDialogResult = DialogResult.OK Then
                APPLOG.WriteLine("Reopening source file to students")
                bOpenFile = True
                Return True
            ElseIf oDialogResult = DialogResult.Cancel Then
                APPLOG.WriteLine("User canceled operation")
                Return False
            End If
        End If

        ' is_file_source_possibly_modified forces the prompt even when every student file matches
        ' the source.
        If is_file_source_possibly_modified OrElse Not IsStudentFilesEqual(sSourceFile) Then
            APPLOG.WriteLine("Some of the student players has different file open than the source file -> Info to user.  Source file: " & sSourceFile)
            oDialogResult = MessageBox.Show(LOCAL.Text("ACT_DLG_DIFFSTUDFILE", "Some of the student players has different file open than the source file.") & vbCrLf & _
                                            LOCAL.Text("ACT_DLG_REOPENFILE_Q", "Would you like to reopen the source file to students?") & _
                                            vbNewLine & vbNewLine & LOCAL.Text("ACT_DLG_FILE", "File: ") & " " & sSourceFile, BRAND.THISAPPLICATION_NAME, _
                                            MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, _
                                            LOCAL.MessageBoxOption)
            If oDialogResult = DialogResult.OK Then
                APPLOG.WriteLine("Reopening source file to students")
                bOpenFile = True
                Return True
            ElseIf oDialogResult = DialogResult.Cancel Then
                APPLOG.WriteLine("User canceled operation")
                Return False
            End If
        End If

        bOpenFile = False
        APPLOG.WriteLine("Checking student player files done. Files OK")

        Return True
    End Function

    ''' <summary>
    ''' Applies only when the activity records a master or student track. If students are recording,
    ''' the user must confirm, and then all student files are closed as in
    ''' ConfirmStudentFileCloseBeforeRecording. Returns False only on cancel.
    ''' </summary>
    Private Function IsStudentPlayersReadyForRecording() As Boolean
        Dim oDialogResult As DialogResult
        If Session.Activity.RecordMasterTrack Or Session.Activity.RecordStudentTrack Then
            APPLOG.WriteLine("Checking if student players are ready for recording")
            If IsStudentsRecording() Then
                APPLOG.WriteLine("Some of the student players are recording -> Info to user")
                oDialogResult = MessageBox.Show(LOCAL.Text("ACT_DLG_OPENINFO_3", "Some of the students are currently recording own voice. Starting activity opens new file to students and the recordings will be lost.") & vbCrLf & _
                                LOCAL.Text("ACT_DLG_CONTINUE_Q", "Would you like to continue?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                If oDialogResult = DialogResult.Cancel Then
                    APPLOG.WriteLine("User canceled operation")
                    Return False
                ElseIf oDialogResult = DialogResult.OK Then
                    APPLOG.WriteLine("Clearing files from students")
                    ShowWaitMessage(LOCAL.Text("ACT_STATUS_CLEARING", "Clearing student temporary audio files, please wait..."), APPVIEW, True)
                    If WaitForAllAudiofilesClosed() Then
                        System.Threading.Thread.Sleep(1000)
                    End If
                    CloseWaitMessage()
                End If
            End If
            APPLOG.WriteLine("Checking student player readiness for recording done. Files OK")
        End If
        Return True
    End Function

    ''' <summary>
    ''' With no accepted users it only writes the file properties for the session, sets bNoStuds
    ''' True and returns True. Otherwise, when bReOpenFileToStudents is set, it closes all student
    ''' files and opens the file only if closing succeeded. Without the flag it returns True and
    ''' leaves the players untouched.
    ''' </summary>
    Private Function CloseAndOpenCurrentAudioFileToStudents(ByRef bNoStuds As Boolean, ByVal bReOpenFileToStudents As Boolean) As Boolean
        Dim bWaitForCopyingReady As Boolean
        Dim bFileOpenedToStudents As Boolean = False

        If Session.Controller.GetAcceptedUsersCount = 0 Then
            If m_oSessionAudioFile.FileInUNCPath Then
                APPLOG.WriteLine("<- PlayerOpen  session       ID: " & Session.ID.ToString & "  File: " & m_oSessionAudioFile.FileWinFullName & "  PostCommand: " & TEventCallback.None.ToString)
                Session.SetSTMProperty("player/file/post_command", TEventCallback.None, False, False)
                Session.SetSTMProperty("player/file/fileinfo", m_oSessionAudioFile.FileWinFullName, False, False)
            Else
                APPLOG.WriteLine("<- PlayerOpen  session       ID: " & Session.ID.ToString & "  File: " & m_oSessionAudioFile.FileShareNameWithPrefix & "  PostCommand: " & TEventCallback.None.ToString)
                Session.SetSTMProperty("player/file/post_command", TEventCallback.None, False, False)
                Session.SetSTMProperty("player/file/fileinfo", m_oSessionAudioFile.FileShareNameWithPrefix, False, False)
            End If
            ' bNoStuds is assigned only here; on the other branch it keeps the caller's value.
            bNoStuds = True
            Return True
        Else
            If bReOpenFileToStudents Then
                ShowWaitMessage(LOCAL.Text("ACT_STATUS_CLEARING", "Clearing student temporary audio files, please wait..."), APPVIEW, True)
                APPLOG.WriteLine("Clearing audiofile session   ID: " & Session.ID)
                If WaitForAllAudiofilesClosed() Then
                    bFileOpenedToStudents = WaitForAllAudiofilesOpened(bWaitForCopyingReady)
                End If
                ' If closing timed out, bWaitForCopyingReady is still False, so the message is
                ' closed and the method returns False.
                If Not bWaitForCopyingReady Then
                    CloseWaitMessage()
                End If
            Else
                bFileOpenedToStudents = True
            End If
            Return bFileOpenedToStudents
        End If
    End Function

End Class
