' Manages files the tutor sends to or opens from the session file list, in this part of a partial
' Windows Forms class. Selected list items or files picked in a dialog are passed, one file at a
' time, to LaunchFileToSession, which checks the target session's media state and then asks MySTM
' to launch, copy-and-launch, or open the file on student machines. Callers track launch success
' and user cancellation through shared ByRef flags and report the outcome in the status bar with
' WriteStatus. Other methods delete empty folders, open files locally or in the built-in player
' panel, share folders over the network, check the per-session folders, and set up the target tab
' buttons.
#Region " Imports "

Option Strict Off
Imports System.IO
Imports System.ComponentModel
Imports BrandPridelio.TutorCommon
Imports GUICommon
Imports GUICommon.Enums
Imports GUIMsg
Imports Logger

#End Region ' Imports 

Partial Public Class frmSessionFiles
    Inherits System.Windows.Forms.Form

#Region " Public Declarations "

#End Region ' Public Declarations 

#Region " Private Declarations "

#End Region ' Private Declarations

#Region " Properties "


#End Region ' Properties

#Region " Public methods "

#End Region ' Public methods

#Region " Private methods "

    ''' <summary>
    ''' Removes one folder and returns True when the folder is gone afterwards, including when it
    ''' never existed. It deletes only empty folders and asks before clearing a read-only attribute.
    ''' </summary>
    Private Function DeleteDirectory(ByVal di As DirectoryInfo) As Boolean
        APPLOG.WriteLine("Deleting folder              " & di.FullName)

        Try
            WriteStatus(LOCAL.Text("SESFILES_FOLDER_REMOVING", "Removing folder"), False, False)

            ' A missing folder counts as success, so callers can treat "already gone" the same as
            ' "deleted".
            If Not di.Exists Then
                Return True
            End If

            ' di.Delete below is the non-recursive overload, so a non-empty folder is refused here
            ' with a message instead of letting Delete throw an IOException.
            If di.GetDirectories().Length > 0 Or di.GetFiles().Length > 0 Then
                APPLOG.WriteLine("Deleting folder failed. Folder is not empty.")

                MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDERDEL_FAILED_2", "Removing folder failed. Folder is not empty!") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & "  " & di.FullName, _
                                BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

                Return False
            End If

            ' File.GetAttributes also works on a directory path, so this reads the folder's own
            ' read-only flag.
            If (System.IO.File.GetAttributes(di.FullName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                APPLOG.WriteLine("Deleting folder failed. Folder is read only -> Asking if it should be deleted anyway")

                If MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDER_RO", "Folder is read-only.") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & _
                                   di.FullName & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("SESFILES_DLG_FOLDERDEL_Q", "Remove it anyway?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, _
                                   MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Yes Then
                    ' Only a Yes answer clears the attribute so Delete can succeed. No and Cancel
                    ' both leave the folder in place.
                    System.IO.File.SetAttributes(di.FullName, FileAttributes.Normal)
                Else
                    ' Exit Function returns the default False. The Finally block still refreshes
                    ' the file list.
                    Exit Function
                End If
            End If

            di.Delete()

            APPLOG.WriteLine("Deleting folder done           ")
            Return True

        Catch err As FileNotFoundException
            ' If the folder disappears between the checks and the delete, the goal is still met,
            ' so both not-found exceptions return True.
            Return True

        Catch err As DirectoryNotFoundException
            Return True

        Catch err As Exception
            ' Setting OwnExceptionHandling before LogException marks this exception as handled
            ' here. The user then sees this method's own message box.
            APPMODEL.OwnExceptionHandling = True
            LogException(err)
            MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDERDEL_FAILED", "Removing folder failed") & ControlChars.NewLine & ControlChars.NewLine & err.Message, BRAND.THISAPPLICATION_NAME, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        Finally
            ' Runs on every exit path, including the early Return True for a missing folder, so
            ' the tutor file list always shows the current disk state.
            UpdateFilelist(TUTOR_ID.ToString())
        End Try

        ' Reached only after the general Catch, so any unexpected error reports failure.
        Return False

    End Function

    ''' <summary>
    ''' Launches every selected file item in lSource to one target session, or to all sessions when
    ''' sTargetSesID is the tutor ID. It returns False only when the student check fails or no file
    ''' was selected. Failure or cancellation still returns True and is shown only in the status
    ''' text.
    ''' </summary>
    Private Function LaunchSelectedFiles(ByVal lSource As ListView, _
                                         ByVal sTargetSesID As String, _
                                         ByVal bCopyAndLaunch As Boolean) As Boolean

        ' Stops before touching the list if the target has no students to receive files.
        If Not VerifyStudentExistence(sTargetSesID) Then Return False

        Dim bCanceled As Boolean
        Dim bLaunchComplete As Boolean
        Dim iItemsLaunched As Integer
        For Each litmLaunch As ListViewItem In lSource.Items
            ' Items whose Tag is not the same type as m_oFile, such as folder entries, are skipped
            ' and not counted.
            If litmLaunch.Selected AndAlso litmLaunch.Tag.GetType() Is m_oFile.GetType() Then
                Dim fiFileToLaunch As FileInfo = litmLaunch.Tag
                iItemsLaunched += 1
                bLaunchComplete = LaunchFile(fiFileToLaunch, sTargetSesID, bCopyAndLaunch, bCanceled)
                ' Stops at the first file that fails or is cancelled. With three selected files
                ' where the second fails, iItemsLaunched ends at 2 and the third file is never
                ' tried.
                If Not bLaunchComplete Then Exit For
            End If
        Next

        ' Zero means the selection held no file items at all. bLaunchComplete is never set in that
        ' case.
        If iItemsLaunched = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
            Return False
        Else
            If bLaunchComplete Then
                If Not bCopyAndLaunch Then
                    WriteStatus(LOCAL.Text("SESFILES_LAUNCH_DONE", "Launching files done"), False)
                End If
            Else
                If bCanceled Then
                    WriteStatus(LOCAL.Text("SESFILES_LAUNCH_FILE_CANCELED", "Launching files canceled"), False)
                Else
                    WriteStatus(LOCAL.Text("SESFILES_LAUNCH_FAILED", "Launching files failed"), True)
                End If
            End If
            ' True here means at least one file was attempted, not that all of them succeeded.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Routes one file to a single session, or to every session when the target equals TUTOR_ID
    ''' (Val turns the ID string into a number for that comparison). Any other target is logged and
    ''' fails.
    ''' </summary>
    Private Function LaunchFile(ByVal fi As FileInfo, _
                                ByVal sTargetSesID As String, _
                                ByVal bCopyAndLaunch As Boolean, _
                                ByRef bCanceled As Boolean) As Boolean

        Dim bLaunchComplete As Boolean = True

        If APPMODEL.Sessions.ContainsKey(sTargetSesID) Then

            Dim s As clsSession = APPMODEL.Sessions(sTargetSesID)
            Return LaunchFileToSession(s, fi, bCopyAndLaunch, bCanceled)

        ElseIf (Val(sTargetSesID) = TUTOR_ID) Then

            ' bLaunchComplete begins True and stays True only while every attempted session
            ' succeeds.
            For Each s As clsSession In APPMODEL.Sessions.Values
                ' Copy-and-launch skips sessions with no accepted students, because no one there
                ' could receive the copy. A plain launch is tried on every session.
                If bCopyAndLaunch Then
                    If s.Controller.GetAcceptedUsersCount() > 0 Then
                        ' The call comes before AndAlso, so each session is still tried after an
                        ' earlier failure. Only the result is combined with the previous sessions.
                        bLaunchComplete = LaunchFileToSession(s, fi, bCopyAndLaunch, bCanceled) AndAlso bLaunchComplete
                    Else
                        APPLOG.WriteLine("CopyLaunch to ses DISCARDED  ID: " & s.ID.ToString() & "  No students to receive file")
                    End If
                Else
                    bLaunchComplete = LaunchFileToSession(s, fi, bCopyAndLaunch, bCanceled) AndAlso bLaunchComplete
                End If

                ' A plain failure moves on to the next session. Only a user cancellation, reported
                ' through the shared bCanceled flag, stops the rest.
                If Not bLaunchComplete Then
                    If bCanceled Then Exit For
                End If
            Next

            ' The result is False if any session tried failed. With no sessions, or with every
            ' session skipped, it stays True.
            Return bLaunchComplete

        Else

            ' Neither a known session ID nor the tutor ID: nothing is launched.
            APPLOG.WriteLine("Launching file failed. Unknown Target:  " & sTargetSesID)
            Return False

        End If

    End Function

    ''' <summary>
    ''' Launches one file to one session and returns True once MySTM accepted the launch.
    ''' Player-type files get extra checks: an active file-based activity blocks the launch, and a
    ''' file already open on the students is either kept or closed and replaced after the tutor
    ''' confirms. Refusals set bCanceled so callers can tell a user stop from a technical failure.
    ''' </summary>
    Private Function LaunchFileToSession(ByVal s As clsSession, _
                                         ByVal fi As FileInfo, _
                                         ByVal bCopyAndLaunch As Boolean, _
                                         ByRef bCanceled As Boolean) As Boolean
        Dim bLaunchStarted As Boolean = False
        Dim bPlayerFile As Boolean

        ' IsPlayerFile decides by extension, so the media checks below apply only to files the
        ' student player handles.
        If clsAppController.IsPlayerFile(fi.Extension) Then

            ' Session is working with files
            If s.State = SessionStates.NoActivity Or _
               s.State = SessionStates.Activity Then

                ' Looks up the file-type audio source, so its ID can be compared with the
                ' session's current source.
                Dim sSourceID As String = AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString
                Dim sourceFile As clsAudioSource = CType(AUDIOSOURCES.Items(sSourceID), clsAudioSource)

                ' Check if students are working with files
                If s.AudioSource.ID = sourceFile.ID AndAlso Not s.AudioSourceFile Is Nothing Then
                    MessageBox.Show(LOCAL.Text("SESFILES_DLG_STUDS_WORKING", "Students are already working with a media file. Before launching a new file you have to end the current activity first.") & ControlChars.NewLine & ControlChars.NewLine & _
                                    LOCAL.Text("SESFILES_DLG_SESSION", "Session:") & ControlChars.Tab & s.Label & ControlChars.NewLine & _
                                    LOCAL.Text("SESFILES_DLG_ACTIVITY", "Activity:") & ControlChars.Tab & s.Activity.Name & ControlChars.NewLine & _
                                    LOCAL.Text("SESFILES_DLG_MEDIAFILE", "Media file: ") & ControlChars.Tab & s.AudioSourceFile.Name, _
                                    BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                    MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    ' Marked as cancelled, not failed: the launch is refused by rule and the
                    ' callers stop their loops.
                    bCanceled = True
                    Return False
                End If
            End If 'Check if students are working with files

            ' Check if students has file already launched
            Dim sOpenFileViewId As String = String.Empty
            Dim sOpenFileName As String = String.Empty
            ' FILE IS ALREADY LAUNCHING
            If s.is_playerfile_launched(sOpenFileViewId, sOpenFileName) Then
                ' The reported name may be quoted. Removing the quotes lets it be compared with
                ' fi.Name, which has none.
                sOpenFileName = sOpenFileName.Replace("""", "")

                ' File is already launched
                If fi.Name.Equals(sOpenFileName) Then
                    ' Launching the same file name again is refused. Only a different file leads
                    ' to the replace question below.
                    MessageBox.Show(LOCAL.Text("SESFILES_DLG_ALREADY_LAUNCHED", "File is already launched to session") & " " & s.Label & ControlChars.NewLine & ControlChars.NewLine & _
                        LOCAL.Text("SESFILES_DLG_FILE", "File: ") & " " & fi.Name, _
                        BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    bCanceled = True
                    Return False
                End If

                ' CALCULATE WIDTH SO THAT IT FITS ALL LABELS
                Dim sStudSession As String = LOCAL.Text("SESFILES_DLG_SESSION", "Session:")
                ' Finds the longest of the three localized labels so the values line up in the
                ' dialog. With the English defaults "Session:" (8), "Media file:" (11) and
                ' "Selected file:" (14), each label is padded to 14 + 5 = 19 characters.
                Dim iDialogTextLength As Integer = sStudSession.Length
                Dim sMediaFile As String = LOCAL.Text("SESFILES_DLG_MEDIAFILE", "Media file:")
                If sMediaFile.Length > sStudSession.Length Then
                    iDialogTextLength = sMediaFile.Length
                End If
                Dim sSelectedFile As String = LOCAL.Text("SESFILES_DLG_SELECTED_FILE", "Selected file:")
                If sSelectedFile.Length > iDialogTextLength Then
                    iDialogTextLength = sSelectedFile.Length
                End If


                ' Students have a file open already
                If MessageBox.Show( _
                    LOCAL.Text("SESFILES_DLG_MEDIAFILE_OPEN", "Students have a media file open already.") & ControlChars.NewLine & ControlChars.NewLine & _
                    sStudSession.PadRight(iDialogTextLength + 5, Convert.ToChar(" ")) & s.Label & ControlChars.NewLine & ControlChars.NewLine & _
                    sMediaFile.PadRight(iDialogTextLength + 5, Convert.ToChar(" ")) & sOpenFileName & ControlChars.NewLine & _
                    sSelectedFile.PadRight(iDialogTextLength + 5, Convert.ToChar(" ")) & fi.Name & ControlChars.NewLine & ControlChars.NewLine & _
                    LOCAL.Text("SESFILES_DLG_FILECHANGE", "Would you like to change currently open media file with selected media file?"), _
                    BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Cancel Then

                    bCanceled = True
                    Return False
                End If

                ' CLOSE THE CURRENTLY OPEN FILE
                If Not MySTM.CloseFile(s, sOpenFileViewId, False, False) Then
                    ' A close failure returns False without setting bCanceled, so callers report
                    ' it as a failed launch, not a cancelled one.
                    MessageBox.Show(LOCAL.Text("SESFILES_CLOSING_FAILED", "Closing file failed") & ControlChars.NewLine & ControlChars.NewLine & _
                                    LOCAL.Text("SESFILES_DLG_MEDIAFILE", "Media file:") & " " & sOpenFileViewId, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    Return False
                End If
            End If

            'OPENS 
            If Not bCopyAndLaunch Then
                ' For a plain launch, the file is opened in the session's players before the
                ' launch call below. For copy-and-launch this step is skipped.
                MySTM.OpenFileToSessionPlayers(s, fi.FullName, NCommon.TEventCallback.FileClose, bCopyAndLaunch)
            End If
            ' Makes the launch record below describe a player document that is not yet open, with
            ' a FileClose callback.
            bPlayerFile = True

        End If

        WriteStatus(LOCAL.Text("SESFILES_LAUNCHING", "Launching file"), False, False)
        ' Stores the name of the file being launched in a form field before the launch starts.
        m_sFileToLaunch = fi.Name

        ' Define file info
        Dim launchFileInfo As New clsFileLaunchInfo

        With launchFileInfo
            .FileWinFullName = fi.FullName
            ' Every launch asks for a restored window state on the student side.
            .WinState = CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_RESTORED

            .PlayerFile = bPlayerFile
            ' Player files start as not opened and carry the FileClose post command. Other
            ' documents are marked opened directly.
            If bPlayerFile Then
                .DocState = CMCCommon.CMCCommonDefs.RROBJ_DOCSTATE_NAME_NOT_OPENED
                .PlayerFilePostCommand = NCommon.TEventCallback.FileClose
            Else
                .DocState = CMCCommon.CMCCommonDefs.RROBJ_DOCSTATE_NAME_OPENED
            End If

            .Args = String.Empty
            .OwnerForm = Me
            .LaunchFileWhenCopied = True
            .InitiationView = FileLaunchInitiateView.SessionFiles
        End With

        ' Launch file
        If MySTM.LaunchFileToSession(s, launchFileInfo, bCopyAndLaunch) Then
            ' The student application is brought up only for player files, because only they run
            ' inside it.
            If bPlayerFile Then ' Show student application
                clsSTMController.ShowStudApplication(s)
            End If
            bLaunchStarted = True
        End If

        If bLaunchStarted Then
            Return True
        Else
            ' Every failure from MySTM is shown to the user and logged here, so callers only
            ' update the status text.
            MessageBox.Show(LOCAL.Text("SESFILES_LAUNCH_FILE_FAILED", "Launching file failed") & ControlChars.NewLine & ControlChars.NewLine & fi.Name, BRAND.THISAPPLICATION_NAME, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            APPLOG.WriteLine("File launching failed")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Opens selected list items locally: files are opened on this machine, and a selected folder
    ''' is entered instead. It returns False only when nothing is selected or no file was opened.
    ''' </summary>
    Private Function OpenSelectedFiles(ByVal lSource As ListView) As Boolean
        If lSource.SelectedItems.Count = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
            Return False
        End If

        Dim bOpenComplete As Boolean
        Dim bFileSelected As Boolean
        Dim bIsFile As Boolean

        Dim iItemsOpened As Integer
        ' Each item is typed as ContentLibraryListViewItem, so the list is expected to contain
        ' only that item type.
        For Each litmOpen As frmSessionFiles.ContentLibraryListViewItem In lSource.Items
            If litmOpen.Selected Then
                Dim bIsDir As Boolean
                ' The item's Tag decides the kind of entry. Comparing with the types of m_oFile
                ' and m_oDir separates files from folders.
                bIsFile = (litmOpen.Tag.GetType() Is m_oFile.GetType())
                bIsDir = (litmOpen.Tag.GetType() Is m_oDir.GetType())

                If bIsFile Then
                    Dim fiFileToOpen As FileInfo = litmOpen.Tag
                    iItemsOpened += 1
                    bOpenComplete = OpenFile(fiFileToOpen)
                End If
                If bIsDir Then
                    ' The first selected folder becomes the current tutor directory, and the
                    ' method returns at once. Files listed after it in the same selection are not
                    ' opened.
                    m_oCurrentTutorDirectory = CType(litmOpen.Tag, DirectoryInfo)
                    UpdateFilelist(TUTOR_ID.ToString)
                    ListView_SelectedIndexChanged(lSource, Nothing)
                    Return True
                End If
            End If
        Next

        ' bIsFile and bOpenComplete keep the values from the last selected item. The final status
        ' therefore reflects the last file examined, not every file.
        If bIsFile Then
            If iItemsOpened = 0 Then
                WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
                Return False
            End If
            ' With file A failing and a later file B succeeding, this still shows "Opening files
            ' done", because only B's result remains.
            If bOpenComplete Then
                WriteStatus(LOCAL.Text("SESFILES_OPEN_DONE", "Opening files done"), False)
            Else
                WriteStatus(LOCAL.Text("SESFILES_OPEN_FAILED", "Opening files failed"), True)
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Opens one file on the tutor machine: player files in the form's own player panel, other
    ''' files with the shell's associated program.
    ''' </summary>
    Private Function OpenFile(ByVal fi As FileInfo) As Boolean

        Try
            APPLOG.WriteLine("Opening file: " & fi.FullName)

            ' Storing the file in m_oCurrentAudioFile comes first, because
            ' PlayCurrentAudioFileWithOwnPlayer plays whatever that field holds.
            If clsAppController.IsPlayerFile(fi.Extension) Then
                m_oCurrentAudioFile = fi

                ShowPlayerGUI(True)
                PlayCurrentAudioFileWithOwnPlayer()
            Else
                ' Process.Start with a bare path opens the file with its associated program. A
                ' missing association or file raises the Win32Exception handled below.
                Process.Start(fi.FullName)
            End If

            Return True
        Catch ex As Win32Exception
            ' Only Win32Exception is caught, so other exceptions from the player path go up to the
            ' caller.
            APPLOG.WriteLine(MessageLevel.Error_, "Opening file failed. File: " & fi.FullName)
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
            MessageBox.Show(LOCAL.Text("SESFILES_OPEN_FILE_FAILED", "Opening file failed.") & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ControlChars.NewLine & fi.Name, BRAND.THISAPPLICATION_NAME, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows or hides the player overlay panel. Its controls are built on the first show and reused
    ''' after that.
    ''' </summary>
    Private Sub ShowPlayerGUI(ByVal bShow As Boolean)
        ' Static keeps the value between calls: the file list that was selected when the player
        ' was last opened.
        Static sPlayerOwnerSesFilelistID As String

        ' SHOW PLAYER GUI
        If bShow Then
            sPlayerOwnerSesFilelistID = m_sSelectedSesFilelistID

            ' SET PLAYER GUI SIZE AND POSITION
            With pnlPlayerGUI
                ' Centers the panel horizontally with a fixed top of 25. With a parent 800 wide
                ' and a panel 300 wide, X is 800/2 - 300/2 = 250.
                .Location = New Point(CInt(.Parent.Width / 2 - .Width / 2), 25)
                .BackColor = BRAND.APPTEXT_COLOR
            End With

            ' CREATE CONTROLS
            If btnPlayerPreview Is Nothing Then
                ' Created only once. Later shows reuse the same button, so it is never added to
                ' the panel twice.
                btnPlayerPreview = New CmdButton.CmdButton
                With btnPlayerPreview
                    pnlPlayerGUI.Controls.Add(btnPlayerPreview)
                    .Parent = pnlPlayerGUI
                    .ButtonImageList = BRAND.ilstButton75_20
                    .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PlayPause
                    .Location = New Point(CInt((pnlPlayerGUI.Width - .Width) / 2), pnlPlayerGUI.Height - .Height - 5)
                    .ButtonText = LOCAL.Text("SESFILES_BTN_PREVIEW", "Preview")
                    .Enabled = False
                    .BringToFront()
                    .ButtonRefresh()
                End With

                ' SET NEW LOCATIONS AND TEXT ON CONTROLS
                With lnkClose
                    ' The close link is placed and labelled only together with the first creation
                    ' of the preview button.
                    .Text = LOCAL.Text("SESFILES_BTN_CLOSE", "Close")
                    .Top = .Parent.Height - .Height - 5
                    .Left = .Parent.Width - .Width - 5
                    .BringToFront()
                End With
            End If

        Else
            ' Hiding the panel returns keyboard focus to the file list the user was working in.
            SetFocusToSelectedFileList()
        End If

        ' Visibility and z-order are set on every call, so the panel stays above the lists when
        ' shown again.
        pnlPlayerGUI.Visible = bShow
        pnlPlayerGUI.BringToFront()

    End Sub

    ''' <summary>
    ''' Lets the user pick one or more files in a dialog and appends them to lstFiles. sSelectedPath
    ''' receives the folder of the first file, and False means the dialog was cancelled or nothing
    ''' was chosen.
    ''' </summary>
    Private Function SelectFiles(ByRef lstFiles As List(Of FileInfo), ByRef sSelectedPath As String, ByVal sCaption As String) As Boolean
        Using dlg As New OpenFileDialog
        ' With DereferenceLinks off, picking a shortcut returns the shortcut file itself, not its
        ' target.
        dlg.DereferenceLinks = False
        dlg.InitialDirectory = APPMODEL.TutorPreference.MediaFileFolder
        dlg.Title = sCaption
        dlg.Multiselect = True
        ' Only Cancel returns early here. Any other dialog result falls through to read the file
        ' names.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return False
        End If
        Dim i As Integer
        ' i is still 0 here, so GetLength(0) returns the number of selected file names.
        Dim length As Integer = dlg.FileNames.GetLength(i)
        If length = 0 Then Return False
        For i = 0 To length - 1
            Dim fi As New FileInfo(dlg.FileNames(i))
            lstFiles.Add(fi)
            ' One dialog selection comes from a single folder, so the first file's directory
            ' serves as the path for all of them.
            If i = 0 Then
                sSelectedPath = fi.Directory.ToString()
            End If
        Next i
        Return True
        End Using
    End Function

    ''' <summary>
    ''' Asks the user for files and launches them to the selected session, or to every session when
    ''' the "All" button is down. Files are copied first when m_iFileLaunchMode is 1 and launched in
    ''' place when it is 0. It returns the last launch result.
    ''' </summary>
    Private Function CopyAndLaunchFilesFrom(ByVal sTargetSesID As String) As Boolean
        Dim lstFiles As New List(Of FileInfo)
        Dim bLaunchComplete As Boolean
        Dim fi As FileInfo
        Dim s As clsSession
        Dim sSelectedPath As String = ""
        Dim bCanceled As Boolean
        Dim bSessionFailed As Boolean

        Dim sDlgCaption As String = ""
        Dim bCopyAndLaunch As Boolean
        Dim bIsOnServer As Boolean

        ' Stops before showing the file dialog if the target has no students.
        If Not VerifyStudentExistence(sTargetSesID) Then Return False

        ' Mode 1 copies files to the students and then launches them. Mode 0 launches them where
        ' they are.
        If m_iFileLaunchMode = 1 Then
            sDlgCaption = LOCAL.Text("SESFILES_DLG_SELECT_FILES_COPYLAUNCH", "Select files to copy and launch")
            bCopyAndLaunch = True
        End If
        If m_iFileLaunchMode = 0 Then
            sDlgCaption = LOCAL.Text("SESFILES_DLG_SELECTTO_LAUNCH", "Select files to launch")
            bCopyAndLaunch = False
        End If

        If SelectFiles(lstFiles, sSelectedPath, sDlgCaption) Then

            Dim sUNCPath As String = ""

            ' When the chosen folder can be reached by a UNC path, the files are relaunched
            ' through that path so student machines can open them.
            If clsAppController.IsUNCPath(sSelectedPath, sUNCPath) Then
                ' Adds a trailing separator so a file name can be appended directly: a UNC folder
                ' \\server\media becomes \\server\media\ and then \\server\media\clip.mp3.
                If Not sUNCPath.EndsWith(Path.DirectorySeparatorChar) Then
                    sUNCPath = sUNCPath & Path.DirectorySeparatorChar
                End If
                bIsOnServer = True
            Else
                bIsOnServer = False
            End If

            'LAUNCH FROM WILL NOT WORK
            If m_iFileLaunchMode = 0 AndAlso (Not bIsOnServer) Then
                ' Launching in place needs a folder the students can reach. A local folder with no
                ' UNC form is refused before anything is launched.
                MessageBox.Show(LOCAL.Text("SESFILES_DLG_LAUNCH_ERR_1", "Launching files failed, because students has does not have access to the selected folder.") & " " & _
                                LOCAL.Text("SESFILES_DLG_SELECTFROM_SERVER", "Please select files from shared network server.") & ControlChars.NewLine & ControlChars.NewLine & _
                                LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & sSelectedPath, _
                                        BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                Return False
            End If

            ' With "All" down, every file goes to every session. A failure only leaves the inner
            ' file loop, so the next session is still tried.
            If Me.btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Down Then
                For Each s In APPMODEL.Sessions.Values
                    For Each fi In lstFiles
                        If bIsOnServer Then
                            ' The same file name under the UNC folder replaces the local path in
                            ' what is sent.
                            Dim fi2 As New FileInfo(sUNCPath & fi.Name)
                            bLaunchComplete = LaunchFileToSession(s, fi2, bCopyAndLaunch, bCanceled)
                        Else
                            bLaunchComplete = LaunchFileToSession(s, fi, bCopyAndLaunch, bCanceled)
                        End If

                        ' A cancellation also ends only this session's file loop, not the session
                        ' loop.
                        If Not bLaunchComplete Then
                            bSessionFailed = True
                            Exit For
                        End If
                    Next
                Next
                ' A later session that succeeds would overwrite bLaunchComplete, so the remembered
                ' failure forces False here.
                If bSessionFailed Then bLaunchComplete = False
            Else
                ' If the selected session ID is no longer in Sessions, nothing is launched.
                ' bLaunchComplete stays False and the status below reports a failure.
                If APPMODEL.Sessions.ContainsKey(Me.m_sSelectedSesID) Then
                    s = APPMODEL.Sessions(Me.m_sSelectedSesID)

                    For Each fi In lstFiles
                        If bIsOnServer Then
                            Dim fi2 As New FileInfo(sUNCPath & fi.Name)
                            bLaunchComplete = LaunchFileToSession(s, fi2, bCopyAndLaunch, bCanceled)
                        Else
                            bLaunchComplete = LaunchFileToSession(s, fi, bCopyAndLaunch, bCanceled)
                        End If

                        If Not bLaunchComplete Then
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The status reflects the last file attempted, or a session that failed before.
            If Not bLaunchComplete Then
                If bCanceled Then
                    WriteStatus(LOCAL.Text("SESFILES_LAUNCH_FILE_CANCELED", "Launching files canceled"), False)
                Else
                    WriteStatus(LOCAL.Text("SESFILES_LAUNCH_FAILED", "Launching files failed"), True)
                End If
            End If
        Else
            ' Closing the file dialog without files is reported as a cancellation.
            WriteStatus(LOCAL.Text("SESFILES_LAUNCH_FILE_CANCELED", "Launching files canceled"), False)
        End If

        ' Returns False both for cancellation and for failure. Only the status text tells them
        ' apart.
        Return bLaunchComplete
    End Function

    ''' <summary>
    ''' Asks TOFGetShareName for a share covering sPath. A return of 0 means one was found, and its
    ''' name is passed back in sShareName.
    ''' </summary>
    Private Function ShareExists(ByVal sPath As String, ByRef sShareName As String) As Boolean
        Dim sShareFound As String = ""
        Dim retVal As Integer

        retVal = TOFGetShareName(sPath, sShareFound)

        ' Any non-zero return code counts as "not shared". The code is only written to the log.
        If retVal = 0 Then
            APPLOG.WriteLine("Sharing found for directory  " & sPath & "  Share name: " & sShareFound)
            sShareName = sShareFound
            Return True
        Else
            APPLOG.WriteLine("Sharing NOT found            Directory: " & APPMODEL.SessionFilesPath & "  retVal: " & retVal)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Shares sSharePath under sShareName. When that name is already taken, it tries numbered names
    ''' until one works or another error comes back, and it returns the resulting UNC path through
    ''' sUNCPath.
    ''' </summary>
    Private Function ShareFolder(ByVal sShareName As String, _
                                 ByVal sSharePath As String, _
                                 ByVal sShareAccess As String, _
                                 ByVal sShareComment As String, _
                                 ByRef sUNCPath As String) As Boolean
        Dim sAlterntiveShareName As String = ""
        Dim iAlternateNumber As Integer

        APPLOG.WriteLine("Sharing session files directory. Root: " & sSharePath)

        Dim bSharingCompleted As Boolean
        ' TOFShareResource returns 0 on success and NERR_DuplicateShare when the name is already
        ' in use.
        Dim retVal As Integer = TOFShareResource(sShareName, sSharePath, sShareAccess, sShareComment, sUNCPath)
        ' On a name clash, suffixes are tried in order: for the name "FILES" it tries "FILES_1",
        ' then "FILES_2", and so on. The loop ends on success or on any error other than a
        ' duplicate name.
        If Not retVal = 0 AndAlso retVal = NERR_DuplicateShare Then
            Do While retVal = NERR_DuplicateShare
                iAlternateNumber += 1
                sAlterntiveShareName = sShareName & "_" & iAlternateNumber.ToString
                retVal = TOFShareResource(sAlterntiveShareName, sSharePath, sShareAccess, sShareComment, sUNCPath)
            Loop

            ' sShareName is passed ByVal, so the new name is used only in the log lines below. The
            ' caller learns the share through sUNCPath.
            sShareName = sAlterntiveShareName
            If retVal = 0 Then
                bSharingCompleted = True
            Else
                bSharingCompleted = False
            End If
        ElseIf retVal = 0 Then
            bSharingCompleted = True
        Else
            bSharingCompleted = False
        End If


        If bSharingCompleted Then
            APPLOG.WriteLine("Sharing session files directory succeeded")
            APPLOG.WriteLine(" Root:            " & sSharePath)
            APPLOG.WriteLine(" Share name:      " & sShareName)
            APPLOG.WriteLine(" Share comment:   " & sShareComment)
            APPLOG.WriteLine(" Share access:    " & sShareAccess.ToString)
            APPLOG.WriteLine(" Share UNC path:  " & sUNCPath)
            Return True
        Else
            APPLOG.WriteLine(MessageLevel.Error_, "Sharing session files directory failed. retVal: " & retVal)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True only if the tutor folder and one folder for each session, named by the
    ''' upper-cased session label, exist under the session files path. With no sessions, only the
    ''' tutor folder is checked.
    ''' </summary>
    Private Function DoesSessionFoldersExist() As Boolean
        Dim sPath As String = APPMODEL.SessionFilesPath & Path.DirectorySeparatorChar & TEXT_TUTOR_FOLDER
        Dim di As New DirectoryInfo(sPath)
        If Not di.Exists Then
            Return False
        End If

        ' The first missing session folder ends the check with False.
        For Each s As clsSession In APPMODEL.Sessions.Values
            sPath = Model.SessionFilesPath & Path.DirectorySeparatorChar & s.Label.ToUpper()
            di = New DirectoryInfo(sPath)
            If Not di.Exists Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Marks cSelected as the only pressed tab button and makes its Tag the selected session ID. It
    ''' then builds the tooltip target text and resizes the file lists for that target.
    ''' </summary>
    Private Sub UpdateTabButtons(ByVal cSelected As CmdButton.CmdButton)
        Dim cButton As CmdButton.CmdButton

        ' Each button is set Down or Up on every call, so the previous selection is cleared
        ' without tracking it separately.
        For Each cButton In m_colButtons.Values
            If cButton Is cSelected Then
                cButton.ButtonState = CmdButton.CmdButton.ButtonStateType.Down
                m_sSelectedSesID = cButton.Tag.ToString()

                m_sSelectedTargetText = LOCAL.Text("SESFILES_TTIP_TARGET", "Target:") & " "
                ' The workstation's own ID stands for all sessions, the tag "ONLINE" for the
                ' online target, and any other tag is looked up as a session ID.
                If m_sSelectedSesID.Equals(MYWORKSTATION.ID.ToString()) Then
                    m_sSelectedTargetText = m_sSelectedTargetText & LOCAL.Text("SESFILES_TTIP_ALLSESSIONS", "All sessions")
                ElseIf m_sSelectedSesID.Equals("ONLINE") Then
                    m_sSelectedTargetText = m_sSelectedTargetText & "Anywhere"
                Else
                    ' Assumes any other tag is a key in APPMODEL.Sessions, so the session label
                    ' can go into the target text.
                    Dim s As clsSession = APPMODEL.Sessions(m_sSelectedSesID)
                    m_sSelectedTargetText = m_sSelectedTargetText & LOCAL.Text("SESFILES_TTIP_SESSION", "Session") & " "
                    m_sSelectedTargetText = m_sSelectedTargetText & s.Label
                End If
            Else
                cButton.ButtonState = CmdButton.CmdButton.ButtonStateType.Up
            End If
        Next

        ' Runs after the loop, so tooltips and icons use the new m_sSelectedSesID and target text.
        UpdateButtonTooltipsAndIcons()
        UpdateFileListSizes(cSelected.Tag.ToString())
    End Sub


    ''' <summary>
    ''' Sets the toolbar for the online target: file management and copy buttons are shown, and the
    ''' buttons that launch, close, preview or hand out files in sessions are hidden.
    ''' </summary>
    Private Sub ShowControlsOnline()
        btnAddFile.Visible = True
        btnRemoveFile.Visible = True
        btnClose.Visible = True
        btnCopytoSes.Visible = True
        btnCopytoTutor.Visible = True
        btnMenu.Visible = True
        btnAnywhere.Visible = True

        ' These buttons act on files in running sessions, which the online target does not have.
        btnCloseFile.Visible = False
        btnCloseAllFiles.Visible = False
        btnCopyLaunch.Visible = False
        btnLaunch.Visible = False
        btnLaunchFrom.Visible = False
        btnPreview.Visible = False
        btnHandout.Visible = False
    End Sub

#End Region ' Private Methods

End Class
