' Manages the tutor's session-files window: finding or creating the session folder tree,
' refreshing the tutor and per-session file lists, and routing button clicks to copy, launch,
' close, hand out, preview and delete operations. File lists, tab buttons and default folders sit
' in string-keyed collections indexed by session ID, with TUTOR_ID as the key of the tutor list,
' and m_sSelectedSesFilelistID names the list that most buttons act on. The btnAll toggle picks
' the target of most actions: when pushed they go to the tutor ID or the whole classroom,
' otherwise to m_sSelectedSesID. UpdateTarget settles the storage path, refreshes the lists and
' selects the target session's tab. The preview button and the player state callback share
' m_bPlayerCommandSent to decide how the preview panel reacts.
Imports Pridelio.STM.LanguageLibrary
Imports Pridelio.CMC.Commons
Imports System.IO
Imports Pridelio.Tutor.Interop
Imports Pridelio.UI

Partial Public Class frmSessionFiles
    Inherits System.Windows.Forms.Form

    '*******************************************************************************************************
    'SessionFiles
    '-------------
    'Displays a lists of files in tutor and student folders. Enables tutor to manage session files.
    '********************************************************************************************************

#Region " Definitions "

    ''' <summary>
    ''' Key of the tutor's own file list in the collections, also passed as the target ID when
    ''' actions go to all students instead of one session.
    ''' </summary>
    Private Const TUTOR_ID As Integer = 10000

#End Region

#Region " Functions "

    ''' <summary>
    ''' Ensures a usable session folder tree, then refreshes the tutor list and switches to the tab
    ''' of Model.SessionFilesTarget. With bChangeExisting True the prompts are skipped and the user
    ''' goes straight to choosing a new location. Returns False when there is no target, or the user
    ''' cancels or declines; otherwise True.
    ''' </summary>
    Private Function UpdateTarget(ByVal bChangeExisting As Boolean) As Boolean
        Dim oSesBtn As New CmdButton.CmdButton
        Dim res As DialogResult
        Dim bChangeExistingAsked As Boolean

        Dim sMsg As String = ""

        ' Without a target there is no tab to select at the end, so nothing is changed.
        If Me.Model.SessionFilesTarget Is Nothing Then
            APPLOG.WriteLine(Logger.MessageLevel.Error, "frmSessionFiles/ Session target is nothing -> Cannot update files")
            Return False
        End If

        If bChangeExisting Then
            bChangeExistingAsked = True
            res = DialogResult.Yes
        Else
            ' An empty stored path skips the existence check below, because the question already
            ' asked decides what happens next.
            If APPMODEL.SessionFilesPath.Length = 0 Then
                res = MessageBox.Show(LOCAL.Text("SESFILES_DLG_PATHMISSING", "The location where the session files will be stored is not defined. Would you like to define it now?") & vbNewLine & vbNewLine, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                bChangeExistingAsked = True
                APPLOG.WriteLine("Session files window activated, but session files directory not set -> Asking it from user...")
            End If

            ' Folders exist: the collections are filled and no dialog is shown, so res stays
            ' unused on this path.
            If Not bChangeExistingAsked Then
                If DoesSessionFoldersExist() Then
                    FillFoldersCollection()
                Else
                    res = MessageBox.Show(LOCAL.Text("SESFILES_DLG_PATHNOTFOUND", "Could not find defined folder for session files! Would you like to browse it yourself?") & vbNewLine & vbNewLine, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    bChangeExistingAsked = True
                    APPLOG.WriteLine("Session files window activated, but session files directory not found -> Asking to browse it from user...")
                End If
            End If
        End If

        ' No question was asked, so the existing location is kept and only the shared flag is
        ' recomputed from it.
        If Not bChangeExistingAsked Then
            SetSessionDefaultFolder()

            m_bSessionFoldersShared = clsAppController.IsUNCPath(APPMODEL.SessionFilesPath, sMsg)
        Else
            ' Only Yes leads to folder selection; No or Cancel from either dialog returns False
            ' without changing anything.
            If res = DialogResult.Yes Then
                Dim bCreated As Boolean
                ' Repeats until the folders are created or the user cancels the browser, so a path
                ' without write permission brings the user back to the browser after the warning.
                Do
                    APPLOG.WriteLine("Selecting session files directory...")

                    Dim sInitialPath As String = ""
                    ' With no stored path the browser opens at My Computer, otherwise at the
                    ' current location.
                    If APPMODEL.SessionFilesPath.Length = 0 Then
                        sInitialPath = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)
                    Else
                        sInitialPath = APPMODEL.SessionFilesPath
                    End If

                    Dim sSelectedPath As String = SelectSessionFilesPath(sInitialPath)
                    Dim sSesFilesPath As String

                    If sSelectedPath Is Nothing Then
                        WriteStatus(LOCAL.Text("SESFILES_SESFOLDERS_CREATE_CANCELED", "Creating session folders canceled"), False)
                        APPLOG.WriteLine("Selecting session files directory canceled")
                        Return False
                    Else
                        ' For a path that IsUNCPath accepts, the string it writes into sMsg
                        ' (logged as the share name) is stored instead of the selected path, and
                        ' the folders count as shared.
                        If clsAppController.IsUNCPath(sSelectedPath, sMsg) Then
                            APPLOG.WriteLine("Session-files directory set  " & sSelectedPath & "  Windows share name: " & sMsg)
                            sSesFilesPath = sMsg
                            m_bSessionFoldersShared = True
                        Else
                            APPLOG.WriteLine("Session-files directory set  " & sSelectedPath)
                            sSesFilesPath = sSelectedPath
                            m_bSessionFoldersShared = False
                        End If
                    End If

                    bCreated = CreateSessionFileFolders(sSesFilesPath)

                    ' The new path goes into APPMODEL only after the folders exist, so a failed
                    ' attempt leaves the earlier setting in place.
                    If bCreated Then
                        APPMODEL.SessionFilesPath = sSesFilesPath

                        WriteStatus(LOCAL.Text("SESFILES_SESFOLDERS_CREATED", "Session folders created"), False)
                        APPLOG.WriteLine("Session-files dirs created   " & sSesFilesPath _
                            & "  \A \B \C \D \E \F \TUTOR")

                        FillFoldersCollection()
                        SetSessionDefaultFolder()

                        ' Saves the new location to the tutor configuration file once the
                        ' collections and default folder are updated.
                        WriteTutorConfigFile(APPMODEL.TutorPreference.ConfigFileName)
                        WriteStatus(LOCAL.Text("SESFILES_CHANGE_SESFOLDER_DONE", "Changing session folders location done"), False)
                        Exit Do
                    Else
                        WriteStatus(LOCAL.Text("SESFILES_SESFOLDERS_CREATE_FAILED", "Creating session folders failed"), True)
                        MessageBox.Show(LOCAL.Text("SESFILES_SESFOLDERS_CREATE_FAILED", "Creating session folders failed.") & vbNewLine _
                            & LOCAL.Text("SESFILES_DLG_CREATE_ERR_1", "This may be because you do not have permission to create folders to selected path.") & " " _
                            & LOCAL.Text("SESFILES_DLG_CREATE_ERR_2", "Please select path where you have folder creating permissions.") & vbNewLine & vbNewLine _
                            & LOCAL.Text("SESFILES_DLG_PATH", "Path: ") & " " & sSesFilesPath, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    End If
                Loop
            Else
                Return False
            End If
        End If

        ' Forgets the tutor subfolder browsed so far before the tutor list is refreshed.
        m_oCurrentTutorDirectory = Nothing

        UpdateFilelist(TUTOR_ID.ToString)

        Dim sId As String = Me.Model.SessionFilesTarget.ID.ToString

        m_sSelectedSesFilelistID = sId.ToString

        ' The tab switch and the session list refresh happen only when a button exists for the
        ' target ID; the selected list ID has already been set either way.
        If m_colButtons.ContainsKey(sId) Then
            oSesBtn = DirectCast(m_colButtons(sId), CmdButton.CmdButton)

            TabClicked(oSesBtn)

            UpdateFilelist(Me.Model.SessionFilesTarget.ID.ToString)
        End If

        ShowControls()

        DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView).Focus()

        Return True
    End Function

    ''' <summary>
    ''' Called by clsAppController whenever a file is opened (launched) or closed
    ''' </summary>
    ''' <returns>False in error situations</returns>
    Public Function UpdateLaunchedFiles(ByVal bLaunched As Boolean, ByVal sFileName As String, ByVal sSessionID As String) As Boolean
        Dim sFileNameOnly As String

        ' Keeps the text after the last directory separator; without one, LastIndexOf gives -1 and
        ' the whole string is kept. For a launched path written as "C:\Files\a b.mp3" in quotes,
        ' this step leaves a b.mp3 with the closing quote, which the next line removes.
        sFileNameOnly = sFileName.Substring(sFileName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
        sFileNameOnly = sFileNameOnly.Replace("""", "")

        If bLaunched Then
            WriteStatus(LOCAL.Text("SESFILES_FILE_LAUNCHED", "File launched") & " - " & sFileNameOnly, False)
        Else
            WriteStatus(LOCAL.Text("SESFILES_FILE_CLOSED", "File closed") & " - " & sFileNameOnly, False)
        End If

        ' Refreshes both the tutor list and the session's list, since either may show the file
        ' whose state changed.
        UpdateFilelist(TUTOR_ID.ToString, m_sFileToLaunch)
        UpdateFilelist(sSessionID, m_sFileToLaunch)

        ' Always returns True once the status and both lists are updated.
        Activate()
        Return True
    End Function

    Public Sub RefreshSessionFiles(ByVal oSes As clsSession)
        ' Nothing means the tutor list; a session is refreshed only when it has an entry in the
        ' default folders collection, otherwise an error is logged.
        If oSes Is Nothing Then
            UpdateFilelist(TUTOR_ID.ToString)
        ElseIf m_colDefaultFolders.ContainsKey(oSes.ID.ToString) Then
            UpdateFilelist(oSes.ID.ToString)
        Else
            APPLOG.WriteLine(Logger.MessageLevel.Error, "Refreshing session files failed. Path not found in folders collection. " & oSes.ID.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Updates the preview panel from a player state code. Codes are acted on only while a command
    ''' from the preview button is pending; otherwise any state resets the panel to ready.
    ''' m_oCurrentAudioFile must be set, because its name is always shown.
    ''' </summary>
    Public Sub PlayerStateChanged(ByVal iState As Integer)
        If pnlPlayerGUI.Visible Then
            If Not m_bPlayerCommandSent Then
                lblPlayerGUI.Text = vbNewLine & vbNewLine & LOCAL.Text("SESFILES_READYFOR_PREVIEW", "Ready for preview") & vbNewLine & vbNewLine & m_oCurrentAudioFile.Name
                If btnPlayerPreview IsNot Nothing Then
                    btnPlayerPreview.ButtonText = LOCAL.Text("SESFILES_BTN_PREVIEW", "Preview")
                    btnPlayerPreview.ButtonState = CmdButton.CmdButton.ButtonStateType.Normal
                    btnPlayerPreview.ButtonRefresh()
                End If
            Else
                ' Codes 2 and 15 restore the ready state, 3 shows playing, and 38 is handled
                ' below; other codes change nothing.
                Select Case iState
                    Case 2, 15
                        lblPlayerGUI.Text = vbNewLine & vbNewLine & LOCAL.Text("SESFILES_READYFOR_PREVIEW", "Ready for preview") & vbNewLine & vbNewLine & m_oCurrentAudioFile.Name
                        If btnPlayerPreview IsNot Nothing Then
                            btnPlayerPreview.ButtonText = LOCAL.Text("SESFILES_BTN_PREVIEW", "Preview")
                            btnPlayerPreview.ButtonState = CmdButton.CmdButton.ButtonStateType.Normal
                            btnPlayerPreview.ButtonRefresh()
                        End If

                    Case 3
                        lblPlayerGUI.Text = vbNewLine & vbNewLine & LOCAL.Text("SESFILES_PLAYING", "Playing...") & vbNewLine & vbNewLine & m_oCurrentAudioFile.Name
                        With btnPlayerPreview
                            .ButtonText = LOCAL.Text("SESFILES_BTN_STOP", "Stop")
                            .Enabled = True
                            .ButtonRefresh()
                            .ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed
                        End With
                        ' Clearing the flag after playback starts makes later state changes reset
                        ' the panel through the first branch.
                        m_bPlayerCommandSent = False

                    Case 38
                        ' For a file that IsExerciseMFF accepts, the button is only re-enabled;
                        ' any other file is started with PlayerStart.
                        If APPMODEL.IsExerciseMFF(m_oCurrentAudioFile.FullName) Then
                            btnPlayerPreview.Enabled = True
                            btnPlayerPreview.ButtonRefresh()
                        Else
                            MySTM.PlayerStart()
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a changed folder path to the session whose label equals the folder's last character,
    ''' compared case-insensitively, and refreshes that session's list. For "X:\Ses\B\" the trailing
    ''' separator is dropped, then only "B" is kept. The path must not be empty, and at most one
    ''' session is refreshed.
    ''' </summary>
    Public Sub FilesChanged(ByVal sFolder As String)
        Dim curSes As clsSession
        Dim sFolderLabel As String = sFolder

        If sFolderLabel.EndsWith(IO.Path.DirectorySeparatorChar) Then
            sFolderLabel = sFolder.Remove(sFolder.Length - 1)
        End If

        sFolderLabel = sFolderLabel.Remove(0, sFolderLabel.Length - 1)

        For Each curSes In Model.Sessions.Values
            If curSes.Label.ToUpper.Equals(sFolderLabel.ToUpper) Then
                RefreshSessionFiles(curSes)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows a folder browser and writes its selected path to sFolder even when the user cancels;
    ''' returns False only for Cancel.
    ''' </summary>
    Private Function SelectFolder(ByRef sFolder As String) As Boolean
        Dim ofbd As New FolderBrowserDialog
        Dim res As DialogResult

        ofbd.Description = LOCAL.Text("SESFILES_LST_TYPE_FOLDER", "Copy selected files to folder...")
        ofbd.ShowNewFolderButton = True

        res = ofbd.ShowDialog()
        sFolder = ofbd.SelectedPath

        ofbd.Dispose()
        ofbd = Nothing

        If res = DialogResult.Cancel Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows or hides the panel's direct child controls; nested controls keep their own visibility.
    ''' The panel is brought to front only when showing.
    ''' </summary>
    Private Sub HidePanelControls(ByVal oPnl As Panel, ByVal bHide As Boolean)
        Dim ctlCurrent As Control

        For Each ctlCurrent In oPnl.Controls
            ctlCurrent.Visible = Not bHide
        Next ctlCurrent

        If Not bHide Then
            oPnl.BringToFront()
        End If
    End Sub

    'Hands out the selected files from the file list to the students.
    Private Sub HandoutSelectedFiles(ByVal lSource As ListView)
        ' Hands out every selected item whose Tag has the same type as m_oFile, so other item
        ' kinds are skipped. The status message appears only when no item qualified.
        Dim oLstItem As ListViewItem
        Dim oFile As FileInfo
        Dim iHandoutsAdded As Integer

        For Each oLstItem In lSource.Items()
            If oLstItem.Selected AndAlso oLstItem.Tag.GetType() Is m_oFile.GetType Then
                oFile = DirectCast(oLstItem.Tag, FileInfo)
                HandoutFileToSTM(oFile.FullName)
                iHandoutsAdded = 1
            End If
        Next

        If iHandoutsAdded = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
        End If
    End Sub

    ''' <summary>
    ''' Sends one file as a handout: to the whole classroom when btnAll is pushed, otherwise to the
    ''' session in m_sSelectedSesID. Returns False with no status message when that ID is not in
    ''' APPMODEL.Sessions.
    ''' </summary>
    Private Function HandoutFileToSTM(ByVal sFileFullname As String) As Boolean
        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            APPLOG.WriteLine("<- Handout             SET   Target: All students  File: " & sFileFullname)
            MySTM.Statemanager.WorkstationOperations.Handout(MySTM.Classroom, MySTM.Classroom, sFileFullname)
        ElseIf APPMODEL.Sessions.ContainsKey(m_sSelectedSesID) Then
            Dim oSession As clsSession

            oSession = APPMODEL.Sessions(m_sSelectedSesID)
            APPLOG.WriteLine("<- Handout             SET   Target: Session " & oSession.Label & "  File: " & sFileFullname)
            MySTM.Statemanager.WorkstationOperations.Handout(MySTM.Classroom, oSession.STMSession, sFileFullname)
        Else
            Return False
        End If

        WriteStatus(LOCAL.Text("SESFILES_HANDOUT_ADDED", "Handout files added"), False, True)
    End Function

    'Returns false if the selected file's folder is not a shared network folder.
    Private Function VerifyHandoutPath(ByVal sSelectedPath As String, ByVal bAcceptLocalFolder As Boolean) As Boolean
        ' Because VB's Or does not short-circuit, IsUNCPath is evaluated even when local folders
        ' are accepted; the warning appears only when both conditions are false.
        Dim oObjs As New SortedList
        Dim sMsg As String = ""

        If bAcceptLocalFolder Or clsAppController.IsUNCPath(sSelectedPath, False, sMsg) Then
            Return True
        Else
            MessageBox.Show(LOCAL.Text("ACT_DLG_FOLDER_ERR", "Selected file cannot be accepted, because students does not have access to the selected file's folder.") & " " & LOCAL.Text("ACT_DLG_SELECTFROM_SERVER", "Please select file from shared network folder.") & vbNewLine & vbNewLine & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & sSelectedPath, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End If
    End Function

#End Region

#Region " Properties "

    Public Property Model() As clsAppModel
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsAppModel)
            m_oModel = Value
        End Set
    End Property

    Public Property SessionFilesHeight() As Integer
        Get
            Return m_iSesFilesHeight
        End Get
        Set(ByVal Value As Integer)
            m_iSesFilesHeight = Value
        End Set
    End Property

#End Region

#Region " Handles "

    ''' <summary>
    ''' With btnAll pushed on a session list, the click offers a menu to add to this session or to
    ''' all sessions. Otherwise files go straight into the current tutor folder or the session's
    ''' default folder.
    ''' </summary>
    Private Sub btnAddFile_ButtonMouseClick(ByVal sender As Object) Handles btnAddFile.ButtonMouseClick
        Dim sFolder As String

        If Not m_sSelectedSesFilelistID.Equals(MYWORKSTATION.ID.ToString) And btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            If btnAddFile.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
                ' The selected list ID is used as a session key here, so it must exist in
                ' APPMODEL.Sessions.
                Dim sLabel As String = APPMODEL.Sessions(m_sSelectedSesFilelistID).Label

                mnuAddToSession.Text = LOCAL.Text("SESFILES_MENU_ADDSES", "Add to session files") & " " & sLabel
                mnuAddToAll.Text = LOCAL.Text("SESFILES_MENU_ADDALL", "Add to all sessions")

                With btnAddFile
                    .ContextMenu = cmnuAddFile
                    ' The menu position offsets the screen mouse position by the form and panel
                    ' origins, so the menu opens near the cursor above the panel.
                    .ContextMenu.Show(Me.pnlCommonControls, New Point((MousePosition.X - Me.Left - pnlCommonControls.Left - 2), MousePosition.Y - Me.Top - pnlCommonControls.Top - pnlCommonControls.Height - 1))
                    ' The button is reset and the menu detached after showing, so the button does
                    ' not stay pushed or open the menu by itself later.
                    .ButtonState = CmdButton.CmdButton.ButtonStateType.Normal
                    .ContextMenu = Nothing
                    .ButtonRefresh()
                End With
            End If
        Else
            If m_sSelectedSesFilelistID.Equals(MYWORKSTATION.ID.ToString) Then
                sFolder = m_oCurrentTutorDirectory.FullName
            Else
                sFolder = CStr(m_colDefaultFolders(m_sSelectedSesFilelistID))
            End If

            AddFiles(sFolder, m_sSelectedSesFilelistID)
        End If
    End Sub

    ''' <summary>
    ''' Copies selected files from the currently selected list into the tutor folder being browsed
    ''' and refreshes under the tutor key.
    ''' </summary>
    Private Sub btnCopytoTutor_ButtonMouseClick(ByVal sender As Object) Handles btnCopytoTutor.ButtonMouseClick
        Dim oLst As New ListView

        oLst = DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView)
        CopySelectedFiles(oLst, m_oCurrentTutorDirectory.FullName, TUTOR_ID.ToString)
        oLst.Focus()
    End Sub

    Private Sub btnCopytoSes_ButtonMouseClick(ByVal sender As Object) Handles btnCopytoSes.ButtonMouseClick
        Dim oLst As New ListView
        Dim folder As String

        ' The source is always the tutor list; only the destination depends on btnAll.
        oLst = DirectCast(m_colFileLists(TUTOR_ID.ToString), ListView)

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            Dim i As Integer
            ' Index i follows the order of Values, so GetKey(i) gives the session ID of each
            ' folder. The tutor folder is skipped because it ends with TEXT_TUTOR_FOLDER.
            For Each folder In m_colDefaultFolders.Values
                If Not folder.EndsWith(TEXT_TUTOR_FOLDER) Then
                    CopySelectedFiles(oLst, folder, CStr(m_colDefaultFolders.GetKey(i)))
                End If
                i = i + 1
            Next
        Else
            CopySelectedFiles(oLst, CStr(m_colDefaultFolders(m_sSelectedSesID)), m_sSelectedSesID)
        End If

        oLst.Focus()
    End Sub

    Private Sub btnPreview_ButtonMouseClick(ByVal sender As Object) Handles btnPreview.ButtonMouseClick
        Dim olst As New ListView

        olst = DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView)

        OpenSelectedFiles(olst)
        olst.Focus()
    End Sub

    Private Sub btnRemoveFile_ButtonMouseClick(ByVal sender As Object) Handles btnRemoveFile.ButtonMouseClick
        Dim olst As New ListView

        olst = DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView)

        DeleteSelectedFiles(olst)
        olst.Focus()
    End Sub

    ''' <summary>
    ''' Shared by the launch and copy-and-launch buttons; the last argument is True only when the
    ''' sender is btnCopyLaunch.
    ''' </summary>
    Private Sub Launch_ButtonMouseClick(ByVal sender As Object) Handles btnLaunch.ButtonMouseClick, btnCopyLaunch.ButtonMouseClick
        Dim olst As New ListView

        olst = DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView)
        ' With btnAll pushed the tutor ID is passed as the target instead of a session ID, as in
        ' the close, close-all and launch-from handlers.
        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            LaunchSelectedFiles(olst, TUTOR_ID.ToString, (sender Is btnCopyLaunch))
        Else
            LaunchSelectedFiles(olst, m_sSelectedSesID, (sender Is btnCopyLaunch))
        End If
        olst.Focus()
    End Sub

    Private Sub btnClose_ButtonMouseClick(ByVal sender As Object) Handles btnCloseFile.ButtonMouseClick
        Dim olst As New ListView

        olst = DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView)

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            CloseSelectedFiles(olst, TUTOR_ID.ToString)
        Else
            CloseSelectedFiles(olst, m_sSelectedSesID)
        End If
        olst.Focus()
    End Sub

    Private Sub btnHandout_ButtonMouseClick(ByVal sender As Object) Handles btnHandout.ButtonMouseClick
        With btnHandout
            .ContextMenu = cmnuHandout
            .ContextMenu.Show(Me.pnlCommonControls, New Point((MousePosition.X - Me.Left - pnlCommonControls.Left - 2), MousePosition.Y - Me.Top - pnlCommonControls.Top - pnlCommonControls.Height - 1))
            .ButtonState = CmdButton.CmdButton.ButtonStateType.Normal
            .ContextMenu = Nothing
            .ButtonRefresh()
        End With
    End Sub

    'Starts or stops the preview of the current audio file.
    Private Sub btnPlayerPreview_ButtonMouseClick(ByVal sender As Object) Handles btnPlayerPreview.ButtonMouseClick
        m_bPlayerCommandSent = True

        If btnPlayerPreview.ButtonState = CmdButton.CmdButton.ButtonStateType.Normal Then
            MySTM.PlayerStop(False)
            SetFocusToSelectedFileList()
        Else
            PlayCurrentAudioFileWithOwnPlayer()
        End If
    End Sub

    ''' <summary>
    ''' Moves the tutor list one folder up and updates the buttons to match the new folder.
    ''' </summary>
    Private Sub btnDirUp_ButtonMouseClick(ByVal sender As Object) Handles btnDirUp.ButtonMouseClick
        m_oCurrentTutorDirectory = m_oCurrentTutorDirectory.Parent
        UpdateFilelist(TUTOR_ID.ToString)
        UpdateButtonTooltipsAndIcons()
    End Sub

    ''' <summary>
    ''' Finds a free name in the current tutor folder and adds it as a list item in edit mode. No
    ''' folder is created on disk in this method.
    ''' </summary>
    Private Sub btnCreateDir_ButtonMouseClick(ByVal sender As Object) Handles btnCreateDir.ButtonMouseClick
        Dim bFolderNameNotOK As Boolean
        Dim iCounter As Integer = 1
        Dim bExists As Boolean
        Dim sFolderBaseName As String = "New Folder"

        m_sNewSubFolderName = sFolderBaseName

        lstTutorFiles.SelectedItems.Clear()

        lstTutorFiles.ListViewItemSorter = New clsListViewItemComparer(1, lstTutorFiles)

        ' The name check is case-sensitive. With "New Folder" and "New Folder (2)" already
        ' present, the first pass moves to "(2)", the second to "(3)", which is accepted.
        Do Until bFolderNameNotOK

            For Each oSubdir As System.IO.DirectoryInfo In m_oCurrentTutorDirectory.GetDirectories()
                If oSubdir.Name.Equals(m_sNewSubFolderName) Then
                    bExists = True
                End If
            Next

            If bExists Then
                iCounter = iCounter + 1
                m_sNewSubFolderName = sFolderBaseName & " (" & iCounter & ")"
                bExists = False
            Else
                bFolderNameNotOK = True
            End If

        Loop

        APPLOG.WriteLine("Creating new sub directory...")
        WriteStatus(LOCAL.Text("SESFILES_FOLDERCREATE_1", "Creating new folder..."), False, False)

        lstTutorFiles.Items.Add(m_sNewSubFolderName)

        ' Setting the sorter again re-sorts the list so the new item falls into place before
        ' editing starts.
        lstTutorFiles.ListViewItemSorter = New clsListViewItemComparer(1, lstTutorFiles)

        StartListItemEdit(lstTutorFiles, True)
    End Sub

    Private Sub btnClose_ButtonMouseClick1(ByVal sender As Object) Handles btnClose.ButtonMouseClick
        Me.Close()
    End Sub

    Private Sub btnCloseAllFiles_ButtonMouseClick(ByVal sender As Object) Handles btnCloseAllFiles.ButtonMouseClick
        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            CloseAllFiles(TUTOR_ID.ToString)
        Else
            CloseAllFiles(m_sSelectedSesID)
        End If

        SetFocusToSelectedFileList()
    End Sub

    Private Sub btnLaunchFrom_ButtonMouseClick(ByVal sender As Object) Handles btnLaunchFrom.ButtonMouseClick
        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            CopyAndLaunchFilesFrom(TUTOR_ID.ToString)
        Else
            CopyAndLaunchFilesFrom(m_sSelectedSesID)
        End If

        SetFocusToSelectedFileList()
    End Sub

    Private Sub btnMenu_ButtonMouseClick(ByVal sender As Object) Handles btnMenu.ButtonMouseClick
        If btnMenu.ButtonState = CmdButton.CmdButton.ButtonStateType.Pushed Then
            With btnMenu
                .ContextMenu = cmnuSettings
                .ContextMenu.Show(Me.pnlCommonControls, New Point((MousePosition.X - Me.Left - pnlCommonControls.Left - 2), MousePosition.Y - Me.Top - pnlCommonControls.Top - pnlCommonControls.Height - 1))
                .ButtonState = CmdButton.CmdButton.ButtonStateType.Normal
                .ContextMenu = Nothing
                .ButtonRefresh()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Records which list was clicked through its Tag, so the buttons act on that list, then sorts
    ''' it by the clicked column.
    ''' </summary>
    Private Sub ListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Dim oLst As New ListView

        oLst = DirectCast(sender, ListView)
        m_sSelectedSesFilelistID = CStr(oLst.Tag())

        UpdateButtonTooltipsAndIcons()

        If e.Column() = 3 Then 'sorting by file date. Sorting by text does not work well for the files.
            oLst.ListViewItemSorter = New clsListViewItemComparer(e.Column, oLst, clsListViewItemComparer.ColumnObjectType.TypeDateTime)
        Else
            oLst.ListViewItemSorter = New clsListViewItemComparer(e.Column, oLst, clsListViewItemComparer.ColumnObjectType.TypeString)
        End If

    End Sub

    ''' <summary>
    ''' Opens the selected items of the list recorded as selected, not of the sender.
    ''' </summary>
    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTutorFiles.DoubleClick
        Dim oLst As New ListView

        oLst = DirectCast(m_colFileLists(m_sSelectedSesFilelistID), ListView)
        m_sSelectedSesFilelistID = CStr(oLst.Tag())

        UpdateButtonTooltipsAndIcons()
        OpenSelectedFiles(oLst)
        oLst.Focus()
    End Sub

    ''' <summary>
    ''' File drops are copied; data with a "System.String" format becomes a link; anything else is
    ''' refused.
    ''' </summary>
    Private Sub ListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstTutorFiles.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetData("System.String") Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Link
        End If
    End Sub

#End Region

End Class
