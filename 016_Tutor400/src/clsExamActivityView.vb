' Extends the base activity view with an exam activity: the tutor picks an exam file, may preview
' it from the temp folder, and Start copies it into the session's collection folder before setting
' the session to Started. SessionStateChanged then sets which buttons are enabled and the player
' lock. On Started it launches the exam program through MySTM and opens a result viewer stamped
' with the launch time; on Finished it unlocks and closes the program. Session.ExamFile is the
' shared state that SelectExamFile writes and the preview, the start handler and the launch read.
' Initialize must run first, since it places the controls the other methods use.
Imports CmdButton
Imports System.Threading
Imports STM.Objects
Imports GUICommon
Imports System.IO
Imports Viewer


Public Class clsExamActivityView
    Inherits clsActivityView

    ''' <summary>
    ''' Toggle button whose pushed state follows the player lock: pushed means locked, and the text
    ''' then offers "Free".
    ''' </summary>
    Private WithEvents btnFreeLock As New CmdButton.CmdButton
    Private WithEvents btnReplay As New CmdButton.CmdButton
    Private lblSelect As New Label
    Private lblSelectedFile As New Label
    Private pnlExam As New Panel
    Private WithEvents btnSelect As New CmdButton.CmdButton
    Private WithEvents btnPreview As New CmdButton.CmdButton
    Private WithEvents fCollectFiles As frmFileCollect
    Private WithEvents lnkOpenResultViewer As New LinkLabel
    Private ttip As New ToolTip
    Private WithEvents ExamViewer As ViewerForm
    ''' <summary>
    ''' Ticks taken when the exam program was launched; given to each viewer as its watcher time
    ''' stamp, so a viewer reopened from the link gets the same value.
    ''' </summary>
    Private m_lExamOpenedDateTimeTicks As Long


    ''' <summary>
    ''' Calls the base first, because picActBG, picMediaControlsBG, lblSelectedMedia and the start
    ''' and end buttons come from the base class. Each control is placed relative to one placed
    ''' before it, so the order of the With blocks matters. The buttons stack upward from the bottom
    ''' of picActBG: Replay, FreeLock 5 pixels above it, Start 5 above FreeLock, and End beside
    ''' Start.
    ''' </summary>
    Public Overloads Overrides Sub Initialize()
        MyBase.Initialize()
        With pnlExam
            .Visible = True
            picActBG.Controls.Add(pnlExam)
            .Parent = picActBG
            .Width = picActBG.Width
            .Height = 240
            .BorderStyle = BorderStyle.None
            ' The panel starts 40 pixels below the bottom of the media controls strip and is 240
            ' pixels high.
            .Location = New Point(0, picMediaControlsBG.Top + picMediaControlsBG.Height + 40)
            .BackColor = Color.Transparent
        End With

        With lblSelect
            pnlExam.Controls.Add(lblSelect)
            .Parent = pnlExam
            .Location = New Point(0, 0)
            .AutoSize = True
        End With


        With lblSelectedFile
            pnlExam.Controls.Add(lblSelectedFile)
            .Parent = pnlExam
            ' lblSelect is already AutoSize and in the panel, so its Height can be read here to
            ' put the file label directly beneath it.
            .Location = New Point(lblSelect.Left, lblSelect.Top + lblSelect.Height)
            .BackColor = picMediaControlsBG.BackColor
            .ForeColor = lblSelectedMedia.ForeColor
            .BorderStyle = BorderStyle.Fixed3D
            .Width = .Parent.Width
            .Height = 20
            .TextAlign = ContentAlignment.MiddleLeft
            ' A file already set on the session is shown at once. Two leading spaces pad the name
            ' in the bordered label, and the tooltip carries the full path.
            If Session.ExamFile IsNot Nothing Then
                lblSelectedFile.Text = "  " & Session.ExamFile.Name
                ttip.SetToolTip(lblSelectedFile, Session.ExamFile.FullName)
            Else
                .Text = ""
            End If
        End With

        With btnSelect
            pnlExam.Controls.Add(btnSelect)
            .Parent = pnlExam
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(lblSelectedFile.Left, lblSelectedFile.Top + lblSelectedFile.Height + 5)
        End With

        With btnPreview
            pnlExam.Controls.Add(btnPreview)
            .Parent = pnlExam
            .ButtonImageList = BRAND.ilstButton75_20
            ' Right-aligned in the panel. It stays disabled until a file exists, and
            ' SelectExamFile enables it once one is chosen.
            .Location = New Point(.Parent.Width - .Width, btnSelect.Top)
            .Enabled = (Session.ExamFile IsNot Nothing)
        End With

        
        With lnkOpenResultViewer
            pnlExam.Controls.Add(lnkOpenResultViewer)
            .Parent = pnlExam
            ' Hidden until a result viewer closes; ExamViewer_Closed shows it so the viewer can be
            ' reopened.
            .Location = New Point(0, btnSelect.Top + btnSelect.Height + 20)
            .Width = .Parent.Width - .Left
            .Visible = False
        End With


        With btnReplay
            picActBG.Controls.Add(btnReplay)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            ' Centers the button. The division yields a Double, which is converted to Integer for
            ' Point with rounding to even: a width of 400 and a button of 75 give 162.5, which
            ' becomes 162.
            .Location = New Point((.Parent.Width - .Width) / 2, picActBG.Height - .Height - 30)
            .Visible = True
            .Enabled = False
        End With

        With btnFreeLock
            picActBG.Controls.Add(btnFreeLock)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            ' Toggle behaviour lets the button show a pushed state for the lock.
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggleButton
            .Location = New Point(21, btnReplay.Top - .Height - 5)
            .Visible = True
            .Enabled = False
        End With
        'These buttons are defined in the base class but need to be placed in the design here
        With btnStartActivity
            picActBG.Controls.Add(btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = 0
            .Location = New Point(btnFreeLock.Left, btnFreeLock.Top - .Height - 5)
            .Visible = True
            ' Start is usable only while connected; SessionStateChanged and ConnectionChanged
            ' adjust it later.
            .Enabled = APPMODEL.Connected
        End With

        With btnEndActivity
            picActBG.Controls.Add(btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = 0
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            .Enabled = False
        End With

        ' Texts are set once layout is complete, through the same routine that runs when the
        ' language changes.
        CultureChanged()

        cboxMediaSources.Focus()

    End Sub

    ''' <summary>
    ''' Releases this view's own controls before the base releases its own, then suppresses
    ''' finalization.
    ''' </summary>
    Public Overrides Sub Dispose()
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' Only the disposing path releases controls. It includes the inherited start and end buttons
    ''' and lblSelectedMedia, which this view placed itself.
    ''' </summary>
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ttip.Dispose()
            btnEndActivity.Dispose()
            btnStartActivity.Dispose()
            btnFreeLock.Dispose()
            btnReplay.Dispose()
            lblSelect.Dispose()
            lblSelectedFile.Dispose()
            lblSelectedMedia.Dispose()
            pnlExam.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The Start text depends on the session state through UpdateStateButtonTexts. The FreeLock
    ''' text depends on its pushed state, which reflects the player lock.
    ''' </summary>
    Friend Overrides Sub CultureChanged()

        'Call our base class so all buttons etc. get a new text
        MyBase.CultureChanged()

        'the buttons in session 
        UpdateStateButtonTexts(Session.State)

        'activity specific buttons
        If btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.PushedButton Then
            ' Pushed means locked (see PlayerLock_Changed), so the button offers the opposite
            ' action.
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free") '"Free"
        Else
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock") ' "Lock"
        End If
        btnReplay.ButtonText = LOCAL.Text("ACT_BTN_REPLAY", "Replay") '"Replay"
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End") '"End"

        lblSelect.Text = LOCAL.Text("ACT_SELECTED_TESTFILE", "Selected test file") '"SELECTED TEST FILE"

        btnSelect.ButtonText = LOCAL.Text("ACT_BTN_BROWSE", "Browse...") '"Browse..."

        btnPreview.ButtonText = LOCAL.Text("ACT_BTN_PREVIEW", "Preview") '"Preview"

        lnkOpenResultViewer.Text = LOCAL.Text("ACT_CHK_REOPEN_RESVIEW", "Reopen Result Viewer")
    End Sub


    ''' <summary>
    ''' Rerunning the state handler recomputes every per-state button for the new connection status
    ''' instead of keeping stale enabling.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        'Disable or enable activityview with connection status 
        picActBG.Enabled = bConnected
        SessionStateChanged(Session.State)
    End Sub

    ''' <summary>
    ''' The Static flag survives between calls and tells a resume from a fresh start. For example,
    ''' Started launches the program, Paused sets the flag, and the next Started sees it set, skips
    ''' the second launch and viewer, then clears it.
    ''' </summary>
    Friend Overrides Sub SessionStateChanged(ByVal iState As GUICommon.Enums.SessionStates)
        'Switch on Session state and enable/disable activity view controls according state
        'could be different from base class session state handling
        Static _IsActivityPaused As Boolean

        ' The base handles common state work first; the settings below override it for this
        ' activity.
        MyBase.SessionStateChanged(iState)

        Select Case iState

            Case Enums.SessionStates.Prepared
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                ' In Prepared, only Start (when connected) and Browse are usable; the lock, Replay
                ' and End stay off.
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                btnSelect.Enabled = True

                _IsActivityPaused = False

            Case Enums.SessionStates.Started
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnEndActivity.Enabled = True
                btnStartActivity.Enabled = False

                ' This later assignment decides End's final enabled state, so End stays disabled
                ' when there is no connection.
                btnEndActivity.Enabled = is_connection
                btnSelect.Enabled = False


                If is_connection Then
                    ' Locks the players with the regular activity lock for the duration of the
                    ' exam.
                    Session.SetSTMProperty("player_locked", Enums.GetPlayerLockRegularActivity)

                    'Check if we already started + opened application
                    If Not _IsActivityPaused Then
                        Dim pb As New PropertyBag
                        pb.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_PROGNAME, BRAND.DEFAULT_EXAM_EXE)
                        pb.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_PROGWINDOW, CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_RESTORED)
                        pb.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_PROGSTATE, CMCCommon.CMCCommonDefs.RROBJ_PRGSTATE_NAME_APPEND)
                        ' The argument is the copy in the collection folder, quoted so that spaces
                        ' survive. The folder and name are joined directly, matching the copy
                        ' target the start handler uses, so the folder string must end with a
                        ' separator. Session.ExamFile must be set here, which the start handler
                        ' ensures before it sets Started.
                        pb.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_ARGUMENTS, """" & Session.ExamCollectionFolder & Session.ExamFile.Name & """")
                        pb.SetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_WORKDIR, Session.ExamCollectionFolder)
                        MySTM.LaunchProgram(Session, pb)

                        ' Taken right after the launch and before OpenExamWatcher, which reads it
                        ' for the viewer's time stamp.
                        m_lExamOpenedDateTimeTicks = Now.Ticks()
                        OpenExamWatcher(True)
                    End If
                End If
                ' Cleared after every Started so a later Paused starts a fresh cycle.
                _IsActivityPaused = False

            Case Enums.SessionStates.Paused
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")

                btnEndActivity.Enabled = is_connection
                ' Marks the pause so that the next Started continues instead of relaunching.
                _IsActivityPaused = True


            Case Enums.SessionStates.Finished
                btnFreeLock.Enabled = is_connection
                ' Replay depends on IsReplayPossible, not just the connection.
                btnReplay.Enabled = IsReplayPossible()
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                btnSelect.Enabled = True

                If is_connection Then
                    'Collapse the recorder sequence
                    Session.SetSTMProperty("player_locked", 0)

                    'Do not close result viewer! progress bar still running
                    MySTM.CloseProgram(Session, BRAND.DEFAULT_EXAM_EXE, True)
                End If
                _IsActivityPaused = False

        End Select
    End Sub
    ''' <summary>
    ''' Any nonzero lock state counts as locked. ButtonRefresh redraws after the state and text
    ''' change, and the base is notified last.
    ''' </summary>
    Public Overloads Overrides Sub PlayerLock_Changed(ByVal iLockState As Integer)

        If iLockState Then
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.PushedButton
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.NormalButton
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        btnFreeLock.ButtonRefresh()

        MyBase.PlayerLock_Changed(iLockState)
    End Sub

    'this function does not change the session state!
    Public Overrides Sub PauseActivity(ByVal bPause As Boolean)
        ' The base runs first. A pause caused by a call then also disables Start and End, so the
        ' activity can be neither continued nor ended during the call.
        Call MyBase.PauseActivity(bPause)

        ' Restricting the access of the Start/End while call is going on
        If (Session.State = Enums.SessionStates.Paused) Then
            If (Session.is_PausedByCall = True) Then
                Me.btnStartActivity.Enabled = False
                Me.btnEndActivity.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Start is blocked while students are being selected.
    ''' </summary>
    Friend Overrides Sub StudentSelectionStarted()
        MyBase.StudentSelectionStarted()

        btnStartActivity.Enabled = False

    End Sub

    Friend Overrides Sub StudentSelectionEnded()
        MyBase.StudentSelectionEnded()

        ' Re-enabled from the connection alone, whatever the session state.
        btnStartActivity.Enabled = is_connection

    End Sub

    ''' <summary>
    ''' Returns False only on Cancel, which leaves any earlier Session.ExamFile untouched.
    ''' CheckFileExists means a returned name refers to an existing file. On success it stores the
    ''' file, updates the label and tooltip, and enables Preview.
    ''' </summary>
    Private Function SelectExamFile() As Boolean

        'Open standard Windows open file dialog and let User select an exam file
        Dim dlgOpen As New OpenFileDialog With {
            .InitialDirectory = APPMODEL.TutorPreference.ExamTestFolder,
            .FileName = "",
            .Title = LOCAL.Text("ACT_DLG_SELECT_TESTFILE", "Select exam test file"),
            .Multiselect = False,
            .CheckFileExists = True,
            .Filter = "PRIDELIO Exam File (*.exm)|*.exm"
        }
        Dim dRes As DialogResult = dlgOpen.ShowDialog()
        Dim sSelectedFile As String = dlgOpen.FileName
        ' Only Cancel is treated as no selection.
        If dRes = Windows.Forms.DialogResult.Cancel Then
            Return False
        End If


        'Store the selected exam file and show text with filename
        Session.ExamFile = New IO.FileInfo(sSelectedFile)
        lblSelectedFile.Text = "  " & Session.ExamFile.Name
        ttip.SetToolTip(lblSelectedFile, Session.ExamFile.FullName)
        btnPreview.Enabled = True

        Return True

    End Function

    Private Sub UpdateStateButtonTexts(ByVal iState As Enums.SessionStates)
        Select Case iState
            Case Enums.SessionStates.Prepared
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case Enums.SessionStates.Started
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case Enums.SessionStates.Paused
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case Enums.SessionStates.Finished
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")

        End Select
    End Sub

    ''' <summary>
    ''' Previews outside the session. The exam and any files listed in its ".cfg" companion are
    ''' copied into the temp folder, and the exam program is started directly with Process.Start on
    ''' the temp copy. MySTM and the session state are not involved. The caller ignores the result.
    ''' </summary>
    Private Function PreviewExamFile() As Boolean
        Dim sExamApp As String = BRAND.DEFAULT_EXAM_EXE
        Try

            Dim fiExamToCopy As New IO.FileInfo(Session.ExamFile.FullName)
            ' The companion is the full exam path plus ".cfg", for example C:\Exams\a.exm gives
            ' C:\Exams\a.exm.cfg.
            Dim sExamCfgToCopy As String = Session.ExamFile.FullName & ".cfg"
            APPLOG.WriteLine("Copying exam test file       " & Session.ExamFile.Name & "  -> Folder: " & System.IO.Path.GetTempPath())


            ShowWaitMessage(LOCAL.Text("ACT_COPYING_FILE", "Copying file, please wait..."), APPVIEW)

            ' GetTempPath ends with a separator, so the name is appended directly; an existing
            ' copy is overwritten.
            fiExamToCopy.CopyTo(IO.Path.GetTempPath() & Session.ExamFile.Name, True)

            If New IO.FileInfo(sExamCfgToCopy).Exists Then

                Dim sExamFileFolder As String = fiExamToCopy.Directory.FullName

                APPLOG.WriteLine("Opening " & sExamCfgToCopy & " for stream read")

                Dim srConfigIn As New StreamReader(sExamCfgToCopy)
                Dim liConfigIn As New List(Of String)

                Try
                    Do While srConfigIn.EndOfStream = False
                        Dim sLine As String = srConfigIn.ReadLine()

                        ' Each line is a path relative to the exam's folder. A line "img\p1.png"
                        ' resolves to C:\Exams\img\p1.png and is copied to the temp folder as
                        ' p1.png, because only the file name is kept.
                        Dim fiToCopy = New IO.FileInfo(sExamFileFolder & "\" & sLine)
                        APPLOG.WriteLine("Copying file" & sExamFileFolder & "\" & sLine & " to " & IO.Path.GetTempPath() & "\" & fiToCopy.Name)


                        ' Overwritten like the exam file itself, so an earlier preview's copy
                        ' does not end the best-effort loop.
                        fiToCopy.CopyTo(IO.Path.GetTempPath() & "\" & fiToCopy.Name, True)
                    Loop
                Catch ex As Exception
                    'do nothing
                    'best effort
                End Try


            End If

            ' The copying message closes before the opening message appears, so only one wait
            ' message shows at a time.
            CloseWaitMessage()

            ShowWaitMessage(LOCAL.Text("ACT_OPENING_TEST", "Opening test, please wait..."), APPVIEW)
            APPLOG.WriteLine("Copying succeeded            -> Execute: " & sExamApp & "  Arguments: " & IO.Path.GetTempPath() & Session.ExamFile.Name)
            ' The exam program gets the quoted temp copy; failing to start the program raises
            ' Win32Exception, handled below.
            System.Diagnostics.Process.Start(sExamApp, """" & IO.Path.GetTempPath() & Session.ExamFile.Name & """")
            APPLOG.WriteLine("Exam test file opened        " & Session.ExamFile.Name)
            CloseWaitMessage()

        Catch ex As ComponentModel.Win32Exception
            ' This handler reports the exam program name, since the program, not the file, failed
            ' to start.
            APPLOG.WriteLine(Logger.MessageLevel.Exception, "Opening Exam file failed. File: " & sExamApp)
            CloseWaitMessage()
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)

            MessageBox.Show(LOCAL.Text("ACT_DLG_TESTFILE_ERR_1", "Exam file could not be opened. ") & vbCrLf & vbCrLf & LOCAL.Text("ACT_DLG_FILE", "File: ") & " " & sExamApp & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' The exam or its temp copy could not be copied or read.
            CloseWaitMessage()
            ' These handlers report the exam file path instead of the program.
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)

            MessageBox.Show(LOCAL.Text("ACT_DLG_TESTFILE_ERR_1", "Exam file could not be opened. ") & vbCrLf & vbCrLf & LOCAL.Text("ACT_DLG_FILE", "File: ") & " " & Session.ExamFile.FullName & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        End Try
    End Function

    ''' <summary>
    ''' True creates a new ViewerForm on the collection folder each time and replaces the WithEvents
    ''' reference, so the Closed and exception handlers follow the newest form. False disposes the
    ''' current one.
    ''' </summary>
    Private Sub OpenExamWatcher(ByVal bOpen As Boolean)

        If bOpen Then
            ExamViewer = New ViewerForm(Session.ExamCollectionFolder)

            'Place viewer window beside the session panel of the parent form
            With ExamViewer
                .Owner = APPVIEW
                .Icon = APPVIEW.Icon
                .StartPosition = FormStartPosition.Manual
                ' Places the viewer 10 pixels right of the session background and 300 pixels above
                ' the top of the clear-session button, relative to the main window.
                .Location = New Point(APPVIEW.Left + APPMODEL.ActiveSession.View.picSesBG.Width + 10, APPVIEW.Top + APPMODEL.ActiveSession.View.btnClearSession.Top - 300)
                .MinimizeBox = True
                .MaximizeBox = False

                .BackColor = BRAND.APPBG_COLOR
                ' Uses the launch ticks from the Started branch; a reopen through the link reuses
                ' that same value.
                .SetWatcherTimeStamp(m_lExamOpenedDateTimeTicks)
                .SetResultViewerName(BRAND.DEFAULT_EXAM_VIEWER)
                .LoadTexts(LOCAL.CurrentCulture)

                .Show()
                .BringToFront()
            End With
        Else
            ExamViewer.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Requires students and an exam file, then runs the file-collect dialog modally. On OK it
    ''' copies the exam and its listed files into the collection folder. Only if no error was
    ''' recorded does it set the session to Started, which is where the launch happens.
    ''' </summary>
    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As Object) Handles btnStartActivity.ButtonMouseClick

        Dim myResult As DialogResult
        Dim sError As String = ""

        If IsStudentsInSession() = False Then
            ' Resets the button's pushed look, because the click is refused.
            btnStartActivity.ButtonState = CmdButton.CmdButton.ButtonStateType.NormalButton
            Return
        End If

        ' Without a chosen file the user is prompted; cancelling the dialog aborts the start.
        If Session.ExamFile Is Nothing = True Then
            If SelectExamFile() = False Then
                Return
            End If
        End If

        lnkOpenResultViewer.Visible = False

        fCollectFiles = New frmFileCollect

        With fCollectFiles
            .Owner = APPVIEW
            .Session = Session
            .CollectType = frmFileCollect.FileCollectType.ExamFile

            'Place file collection window below the selected media box
            .Location = New Point(APPVIEW.Left + APPMODEL.ActiveSession.View.picSesBG.Width + 10, APPVIEW.Top + APPMODEL.ActiveSession.View.btnClearSession.Top - 180)
            myResult = .ShowDialog
            ' The dialog's session reference is cleared and the form disposed at once; only
            ' myResult is used afterwards.
            .Session = Nothing
            .Dispose()
        End With
        If myResult = DialogResult.OK Then
            Try

                Dim bDoCopy As Boolean = True
                Dim fiExamToCopy As New IO.FileInfo(Session.ExamFile.FullName)
                Dim fcExamCopied As New IO.FileInfo(Session.ExamCollectionFolder & Session.ExamFile.Name)

                ' Only name and byte length are compared: a target of 2048 bytes against a source
                ' of 2048 bytes skips the copy. The listed ".cfg" files are then also skipped, as
                ' they are copied only inside the copy branch.
                If fcExamCopied.Exists AndAlso fcExamCopied.Length = fiExamToCopy.Length Then
                    'Same file, do not copy
                    bDoCopy = False
                End If

                If bDoCopy Then
                    ShowWaitMessage(LOCAL.Text("ACT_COPYING_FILE", "Copying file, please wait..."), APPVIEW)
                    APPLOG.WriteLine("Copying exam test file to selected folder.  Test file: " & Session.ExamFile.FullName & "  -> Folder: " & Session.ExamCollectionFolder)


                    fiExamToCopy.CopyTo(Session.ExamCollectionFolder & Session.ExamFile.Name, True)


                    Dim sExamCfgSourceFile As String = Session.ExamFile.FullName & ".cfg"
                    If New IO.FileInfo(sExamCfgSourceFile).Exists Then
                        Dim sExamFileFolder As String = fiExamToCopy.Directory.FullName

                        ' The config is opened for reading only.
                        Dim fsConfig As New IO.FileStream(sExamCfgSourceFile, FileMode.Open, FileAccess.Read)
                        Dim srConfigIn As New StreamReader(fsConfig)

                        Dim liConfigIn As New List(Of String)

                        Try
                            Do While srConfigIn.EndOfStream = False
                                ' Lines resolve against the exam's folder, and only the file name
                                ' is kept in the target, as in the preview.
                                Dim fiToCopy = New IO.FileInfo(sExamFileFolder & "\" & srConfigIn.ReadLine())

                                ' Overwritten like the exam itself, so files of an earlier copy are
                                ' replaced.
                                fiToCopy.CopyTo(Session.ExamCollectionFolder & "\" & fiToCopy.Name, True)
                            Loop
                        Catch ex As Exception
                            ' A listed file that cannot be copied stops the start as the exam's own
                            ' copy does; the exam's copy goes, so the next Start copies again.
                            sError = ex.Message
                            fcExamCopied.Delete()
                        End Try
                    End If

                    ' The wait message closes here on success; error paths close it below.
                    If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("Copying succeeded")
                    CloseWaitMessage()
                Else
                    APPLOG.WriteLine("No need to copy exam test file, already in the same folder.  Test file: " & Session.ExamFile.FullName & "  -> Folder: " & Session.ExamCollectionFolder)

                End If


            Catch exArg As ArgumentException
                ' Each handler logs the exception and keeps its message; a non-empty sError is
                ' what blocks the start.
                APPMODEL.OwnExceptionHandling = True
                LogException(exArg)
                sError = exArg.Message
            Catch exUnauth As UnauthorizedAccessException
                APPMODEL.OwnExceptionHandling = True
                LogException(exUnauth)
                sError = exUnauth.Message
            Catch exIO As IO.IOException
                APPMODEL.OwnExceptionHandling = True
                LogException(exIO)
                sError = exIO.Message
            Catch exSec As System.Security.SecurityException
                APPMODEL.OwnExceptionHandling = True
                LogException(exSec)
                sError = exSec.Message
            Catch exNSup As NotSupportedException
                APPMODEL.OwnExceptionHandling = True
                LogException(exNSup)
                sError = exNSup.Message
            End Try


            ' An error from the copy or a listed file closes the wait message, logs and shows the
            ' message. It then returns before the session state changes, so the session stays as
            ' it was.
            If sError.Length > 0 Then
                CloseWaitMessage()
                APPLOG.WriteLine(Logger.MessageLevel.Exception, "Copying exam test file to selected folder failed. ")
                myResult = MessageBox.Show(LOCAL.Text("ACT_DLG_TESTFILE_ERR_2", "Could not copy the test file to the collection folder.") & vbCrLf & sError, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                Return
            End If

            ' Set only after a successful or skipped copy.
            Session.State = Enums.SessionStates.Started
        End If

    End Sub

    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As Object) Handles btnEndActivity.ButtonMouseClick
        ' End goes straight to Finished, where the program is closed and the lock cleared when
        ' connected.
        Session.State = Enums.SessionStates.Finished
    End Sub


    Private Sub FreeLock_ButtonMouseClick(ByVal sender As Object) Handles btnFreeLock.ButtonMouseClick
        ' Any nonzero current lock value frees the players; otherwise the regular activity lock is
        ' applied.
        If Session.GetSTMProperty("player_locked") Then
            Session.SetSTMProperty("player_locked", 0)
        Else
            Session.SetSTMProperty("player_locked", Enums.GetPlayerLockRegularActivity)
        End If

    End Sub

    Private Sub btnReplay_ButtonMouseClick(ByVal sender As Object) Handles btnReplay.ButtonMouseClick
        ' Replay stops, then starts the session's player, so playback begins again.
        MySTM.PlayerStop(Session)
        MySTM.PlayerStart(Session)

    End Sub

    Private Sub btnSelect_ButtonMouseClick(ByVal sender As Object) Handles btnSelect.ButtonMouseClick

        ' The result is ignored; the label and Preview are updated inside SelectExamFile.
        SelectExamFile()


    End Sub

    Private Sub btnPreview_ButtonMouseClick(ByVal sender As Object) Handles btnPreview.ButtonMouseClick
        PreviewExamFile()
    End Sub

    Private Sub ExamViewer_ExamViewerException(ByVal aExamViewerException As System.Exception) Handles ExamViewer.ExamViewerException
        ' Errors raised by the result viewer are shown to the tutor instead of being dropped.
        MessageBox.Show(LOCAL.Text("ACT_DLG_RESVIEW_EXC", "Exception in Result Viewer") & ControlChars.CrLf & ControlChars.CrLf & aExamViewerException.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
    End Sub

    Private Sub ExamViewer_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExamViewer.Closed
        ' Once the viewer is closed, the link lets the tutor open it again.
        lnkOpenResultViewer.Visible = True
    End Sub

    Private Sub lnkOpenResultViewer_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOpenResultViewer.LinkClicked

        ' The link is hidden again while a viewer is open, and the new viewer gets the original
        ' launch time stamp.
        lnkOpenResultViewer.Visible = False
        OpenExamWatcher(True)


    End Sub

End Class
