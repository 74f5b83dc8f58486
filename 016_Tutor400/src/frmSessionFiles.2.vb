' Manages the session files form: tab switching, adding files to one or all session folders,
' closing launched files on student desktops, localized texts, toolbar tooltips and icons, and
' folder watching. A tab click stores the selected list ID and label, and
' UpdateButtonTooltipsAndIcons reads them to build the Source/Target lines of each tooltip.
' Closing starts in CloseSelectedFiles or CloseAllFiles and goes through ShowSavingQuestion, which
' takes its dialog text from the close buttons' tooltips, so those tooltips must already hold a
' line break. Single files go through CloseFile and then CloseFileFromSession, which decides
' whether the player is closed first. FillFoldersCollection and SetSessionDefaultFolder build one
' folder path per list from the session files path and feed the file lists and the file watchers.
Option Strict Off
Option Explicit On 
Imports System.IO
Imports Tutor400.clsAppController
Imports BrandPridelio.TutorCommon

Partial Public Class frmSessionFiles
	Inherits System.Windows.Forms.Form
#Region "Form Message Handling"

    ''' <summary>
    ''' Handles all tab buttons click event
    ''' </summary>
    ''' <param name="sender">Object that callled the event handler</param>
    ''' <remarks>Updates view according to the button that is clicked</remarks>
    ''' <summary>The tab button clicked last.</summary>
    Private db As CmdButton.CmdButton

    ''' <summary>
    ''' Clicking the tab that was clicked last only forces it back to the DOWN state. Clicking any
    ''' other tab updates the tab buttons and stores the tab's text as the selected session label
    ''' and its Tag as the selected file-list ID. In both cases tooltips, focus and visible controls
    ''' are refreshed, and db is set to the clicked button so the next click can spot a repeat.
    ''' </summary>
    Private Sub TabClicked(sender As Object) Handles btnAll.ButtonMouseClick

        Dim btnTab As CmdButton.CmdButton

        ' A sender that is not a CmdButton makes CType throw an InvalidCastException.
        btnTab = CType(sender, CmdButton.CmdButton)

        ' Re-clicking the current tab keeps it pressed and leaves the selected ID and label as
        ' they are.
        If btnTab Is db Then
            btnTab.ButtonState = CmdButton.CmdButton.ButtonStateType.DOWN
        Else
            UpdateTabButtons(btnTab)
            m_sSelectedSesLabel = btnTab.ButtonText

            If btnTab IsNot Nothing Then
                ' The Tag holds the list ID that UpdateButtonTooltipsAndIcons compares with the
                ' workstation ID and "ONLINE", and otherwise uses as a key into APPMODEL.Sessions.
                m_sSelectedSesFilelistID = CStr(btnTab.Tag)
            End If
        End If

        UpdateButtonTooltipsAndIcons()
        SetFocusToSelectedFileList()

        ' Stored after the refresh so the repeat check at the top compares the next click against
        ' this one.
        db = CType(sender, CmdButton.CmdButton)

        ShowControls()

    End Sub

#End Region

#Region "Class features"

    ''' <summary>
    ''' Asks the user for files and copies them one at a time into sTargetPath for the list
    ''' sTargetListviewID. The first copy that fails or is cancelled stops the loop. A cancel,
    ''' whether in the selection dialog or during copying, writes a plain status, while a failed
    ''' copy writes an error status.
    ''' </summary>
    Private Function AddFiles(sTargetPath As String, sTargetListviewID As String) As Boolean

        Dim bResult As Boolean = False
        Dim sSubPath As String = ""

        ' The list is created anew on each call so files from an earlier selection are not copied
        ' again.
        files = New List(Of FileInfo)

        If SelectFiles(files, sSubPath, LOCAL.Text("SESFILES_DLG_SELECT_FILES_TOADD", "Select files to add")) = True Then

            Dim bCopyResult As Boolean = False 'False = fails or cancels
            Dim bCancel As Boolean = False
            For Each fi As FileInfo In files
                ' bCancel is read after the loop to tell a user cancel apart from a copy error.
                bCopyResult = CopyFile(fi, sTargetPath, sTargetListviewID, bCancel)
                If bCopyResult = False Then
                    Exit For
                End If
            Next

            If bCopyResult = False Then
                If bCancel = True Then
                    WriteStatus(LOCAL.Text("SESFILES_ADDING_CANCELED", "Adding files canceled"), False)
                Else
                    WriteStatus(LOCAL.Text("SESFILES_ADDING_FAILED", "Adding files failed"), True)
                End If
            End If
        Else
            WriteStatus(LOCAL.Text("SESFILES_ADDING_CANCELED", "Adding files canceled"), False)
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Copies one selection of files into every default folder except the tutor folder. The list ID
    ''' passed to CopyFile is a counter that starts at 0 and goes up once for each non-tutor folder,
    ''' in the collection's enumeration order; it is not the session ID. The first failed or
    ''' cancelled copy writes a status and leaves the function at once, so folders later in the
    ''' order receive nothing.
    ''' </summary>
    Private Function AddFilesToAllSessions() As Boolean

        Dim bResult As Boolean = False
        Dim sSubPath As String = ""

        Dim colFiles As List(Of FileInfo)
        colFiles = New List(Of FileInfo)
        Dim bDone As Boolean
        Dim bCancel As Boolean
        Dim sTargetID As Integer = 0

        If SelectFiles(colFiles, sSubPath, LOCAL.Text("SESFILES_DLG_SELECT_FILES_TOADD", "Select files to add")) = True Then

            ' Despite its name, sID runs over the collection's values, which FillFoldersCollection
            ' fills with folder paths; each path is passed to CopyFile as the target path.
            For Each sID As String In m_colDefaultFolders.Values
                ' The tutor folder path is the session files path with TEXT_TUTOR_FOLDER appended,
                ' so this suffix test skips it, while folders ending in an upper-cased session
                ' label are used.
                If sID.EndsWith(TEXT_TUTOR_FOLDER) = False Then
                    For Each fi As FileInfo In colFiles

                        bDone = CopyFile(fi, sID, sTargetID.ToString, bCancel)
                        If bDone = False Then
                            Exit For
                        End If
                    Next

                    ' Example: three session folders plus the tutor folder give the list IDs 0, 1
                    ' and 2, because the skipped tutor folder does not advance the counter.
                    sTargetID += 1

                    ' Checked only after the inner loop has ended, so a failure stops the whole
                    ' operation instead of moving on to the next folder.
                    If bDone = False Then
                        If bCancel = True Then
                            WriteStatus(LOCAL.Text("SESFILES_ADDING_CANCELED", "Adding files canceled"), False)
                            Exit Function
                        Else
                            WriteStatus(LOCAL.Text("SESFILES_ADDING_FAILED", "Adding files failed"), True)
                            Exit Function
                        End If
                    End If
                End If
            Next

        Else
            WriteStatus(LOCAL.Text("SESFILES_ADDING_CANCELED", "Adding files canceled"), False)
        End If
        Return bResult
    End Function


    ''' <summary>
    ''' Closes selected files from session the file is launched.
    ''' </summary>
    ''' <param name="lSource">Listview.If the source is tutor files list, then the target has to be defined! otherwise files from all sessions will be closed</param>
    ''' <param name="sTargetSesID">Session id of file that is launched. Can be = 10000 if lSource = tutor file list</param>
    ''' <returns>True, if closing done</returns>
    ''' <remarks></remarks>
    Private Function CloseSelectedFiles(lSource As ListView, sTargetSesID As String) As Boolean
        ' First pass: counts the selected rows whose Tag has the same type as m_oFile, and joins
        ' the non-empty texts of the Launched column (sub-item 4). Folder rows and other rows are
        ' ignored here and again in the closing pass.
        Dim sLaunchedFilesText As New System.Text.StringBuilder
        Dim iSelectedFiles As Integer = 0
        Dim iSelectedLaunchedFiles As Integer = 0
        Dim item As ListViewItem

        ' Collects launched files text from all selected files in both lists
        For Each item In lSource.Items
            ' Every selected row must carry a Tag, because GetType is called on it. The type
            ' comparison is what separates file rows from other rows.
            If item.Selected = True AndAlso item.Tag.GetType Is m_oFile.GetType Then

                iSelectedFiles += 1

                If item.SubItems.Item(4).Text.Length > 0 Then
                    sLaunchedFilesText.Append(item.SubItems.Item(4).Text)
                    iSelectedLaunchedFiles += 1
                End If
            End If
        Next

        ' The joined text is used only for the label search below, which checks whether the target
        ' session appears among the launched entries.
        Dim sFilesLaunchedToSessions As String = sLaunchedFilesText.ToString

        ' Checks run in order: with no file selected, the status says so; with files selected but
        ' none launched, a different status is written.
        If iSelectedFiles = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
            Return False
        End If

        If iSelectedLaunchedFiles = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_CANNOT_CLOSE_NOTANY", "File cannot be closed, because it is not launched to any session!"), False)
            Return False
        End If

        'When closing selected files from Tutor files list, check that the file is launched to correct session
        If lSource Is lstTutorFiles Then
            ' Tutor file can be launched only to current selected session, so check that
            If APPMODEL.Sessions.ContainsKey(sTargetSesID) = True Then
                ' Runs only when the target ID is a known session. An ID such as 10000 skips this
                ' check, and CloseFile then closes the file in all sessions.
                Dim sesTarget As clsSession = APPMODEL.Sessions.Item(sTargetSesID)
                ' A match anywhere in the joined launched text is enough, so at least one selected
                ' file must show this session's label.
                If sFilesLaunchedToSessions.IndexOf(sesTarget.Label) = -1 Then
                    WriteStatus(LOCAL.Text("SESFILES_CANNOT_CLOSE_NOTSES", "File cannot be closed, because it is not launched to session") & " " & sesTarget.Label, False)
                    Return False
                End If
            End If
        End If

        Dim allowSave As Boolean
        Dim deleteFileFromShare As Boolean

        ' The dialog returns the save and delete-from-share choices through ByRef. Cancelling it
        ' stops before any file is closed.
        If ShowSavingQuestion(False, allowSave, deleteFileFromShare) = False Then
            Return False
        End If

        Dim iResult As Boolean
        'Close selected files from student desktop
        For Each item In lSource.Items
            If item.Selected = True AndAlso item.Tag.GetType Is m_oFile.GetType Then
                Dim fi As FileInfo = CType(item.Tag, FileInfo)
                iResult = CloseFile(fi, sTargetSesID, allowSave, deleteFileFromShare)
                ' The first failure stops the remaining files; files closed before it stay closed.
                If iResult = False Then Exit For
            End If
        Next

        If iResult Then
            WriteStatus(LOCAL.Text("SESFILES_CLOSING_DONE", "Closing files done"), False)
        Else
            WriteStatus(LOCAL.Text("SESFILES_CLOSING_FAILED", "Closing files failed"), True)
        End If

        ' Returns True once closing has been tried, even if a file failed. The outcome is reported
        ' only through the status line.
        Return True
    End Function

    ''' <summary>
    ''' Picks the target from the ID. A known session ID closes the file in that session only. An ID
    ''' whose numeric value is 10000 closes it in every session and stops at the first session that
    ''' fails. Any other ID is logged and returns False. Val reads the leading digits, so "10000"
    ''' and "10000x" both take the all-sessions branch.
    ''' </summary>
    Private Function CloseFile(fi As FileInfo, sTargetSesID As String, bAllowSave As Boolean, bDeleteFileFromShare As Boolean) As Boolean
        Dim s As clsSession
        Dim bResult As Boolean

        If APPMODEL.Sessions.ContainsKey(sTargetSesID) = True Then
            s = APPMODEL.Sessions.Item(sTargetSesID)

            bResult = CloseFileFromSession(s, fi, bAllowSave, bDeleteFileFromShare)
        ElseIf Val(sTargetSesID) = 10000 Then         'ID = 10000. File is closed f.e from arena, so close it from all sessions
            For Each s In APPMODEL.Sessions.Values
                If Not CloseFileFromSession(s, fi, bAllowSave, bDeleteFileFromShare) Then
                    Return False
                End If

            Next
            bResult = True
        Else
            APPLOG.WriteLine("Closing file failed. Unknown Target:  " & sTargetSesID)
            bResult = False
        End If


        Return bResult
    End Function

    ''' <summary>
    ''' Closes one file in one session only if that session has it launched. A file that is not
    ''' launched there counts as success, so callers looping over sessions keep going. Only a player
    ''' file is preceded by closing the player, and only when the session is neither in Instruction
    ''' nor in Playing state.
    ''' </summary>
    Private Function CloseFileFromSession(s As clsSession, fi As FileInfo, bAllowSave As Boolean, bDeleteFileFromShare As Boolean) As Boolean
        Dim sFileLaunchedPath As String = ""

        Dim closePlayer As Boolean = True

        ' If closed file is player file then check if the file is launched to the session in instruction or in play mode.
        ' If not closing player files when they launched to play mode will cause nplayer update crash in Handover mode
        If IsPlayerFile(fi.Extension) Then
            If s.State = GUICommon.Enums.SessionStates.Instruction Or s.State = GUICommon.Enums.SessionStates.Playing Then
                closePlayer = False
            End If
        Else
            closePlayer = False
        End If

        ' The check also fills sFileLaunchedPath, which is used as the folder prefix for the file
        ' name when the file is closed.
        If s.is_file_launched(fi.FullName, sFileLaunchedPath) = True Then

            WriteStatus(LOCAL.Text("SESFILES_CLOSING", "Closing file"), False, False)

            ' The player is closed before the file, in the same order that
            ' CloseAllLaunchedDocumentsFromSession uses.
            If closePlayer Then
                MySTM.PlayerClose(s)
            End If

            MySTM.CloseFile(s, sFileLaunchedPath & fi.Name, bAllowSave, bDeleteFileFromShare)

            Return True
        Else
            Return True     ' File was not launched, so closing is OK
        End If

    End Function

    ''' <summary>
    ''' Closes all files in student desktops launched from the selected session
    ''' </summary>
    ''' <param name="sTargetSesID">Session ID containing lauched files</param>
    ''' <returns>True, if sessions had launched files that were closed</returns>
    ''' <remarks></remarks>
    Private Function CloseAllFiles(sTargetSesID As String) As Boolean

        ' Closes nothing unless IsFilesLaunchedToSession reports launched files for the target.
        ' That call also returns the session through s, and the status uses its label when the ID
        ' is a known session. An ID that is not a session key closes launched documents in every
        ' session.
        Dim bAllowSave As Boolean
        Dim bDeleteFileFromShare As Boolean
        Dim s As clsSession = Nothing

        If IsFilesLaunchedToSession(sTargetSesID, s) = False Then
            If APPMODEL.Sessions.ContainsKey(sTargetSesID) Then
                ' s here comes from IsFilesLaunchedToSession, because this branch runs before the
                ' lookup below.
                WriteStatus(LOCAL.Text("SESFILES_NO_LAUNCHED_SES", "No files launched to a session") & " " & s.Label.ToUpper, False)
            Else
                WriteStatus(LOCAL.Text("SESFILES_NO_LAUNCHED_ANY", "No files launched to any session"), False)
            End If
            Return False
        End If

        If ShowSavingQuestion(True, bAllowSave, bDeleteFileFromShare) = False Then
            Return False
        End If

        ' Close all files launched from a target session

        If APPMODEL.Sessions.ContainsKey(sTargetSesID) Then
            ' Looked up again by ID, so the session closed is the one stored under sTargetSesID.
            s = APPMODEL.Sessions.Item(sTargetSesID)

            CloseAllLaunchedDocumentsFromSession(s, bAllowSave, bDeleteFileFromShare)
        Else
            ' If target session ID is not specified, close files in all sessions
            For Each s In APPMODEL.Sessions.Values
                CloseAllLaunchedDocumentsFromSession(s, bAllowSave, bDeleteFileFromShare)
            Next

        End If

        ' The counts returned by CloseAllLaunchedDocumentsFromSession are discarded; True means
        ' only that closing went ahead after the dialog.
        Return True

    End Function

    ''' <summary>
    ''' Closes all ducuments that are launched from the session
    ''' </summary>
    ''' <param name="oSes">Session that files are closed from</param>
    ''' <param name="bAllowSave">If True save dialog is shown when closing start control</param>
    ''' <returns>Number of the launched files that were closed from session</returns>
    ''' <remarks></remarks>
    Private Function CloseAllLaunchedDocumentsFromSession(oSes As clsSession, bAllowSave As Boolean, bDeleteFileFromShare As Boolean) As Integer
        ' A session without an STM session returns 0 without closing anything.
        If oSes.STMSession Is Nothing Then Return 0

        Dim lst As New SortedList
        Dim iIndex As Integer
        Dim sFileName As String

        ' Only files launched from the directory view are listed; the sorted list's values are the
        ' file names passed to CloseFile.
        lst = oSes.GetLaunchedFilesByInitiateView(FileLaunchInitiateView.Directory)
        ' Example: three listed files give three CloseFile calls and a return value of 3, plus a
        ' player close before each player file when the state allows it.
        For iIndex = 0 To lst.Count - 1
            sFileName = CStr(lst.GetByIndex(iIndex))

            'Closing player changes NPlayerLauncher.ShowDocument to false, which does not allow other launched documents to be opened, so closing player
            'is needed to be done before closing control, but if playing, lesson close can be used.
            If IsPlayerFile(sFileName) Then
                If oSes.State = GUICommon.Enums.SessionStates.Instruction Or oSes.State = GUICommon.Enums.SessionStates.Playing Then
                    'Do nothing
                Else
                    MySTM.PlayerClose(oSes)
                End If
            End If

            MySTM.CloseFile(oSes, sFileName, bAllowSave, bDeleteFileFromShare)

        Next

        Return lst.Count
    End Function

    ''' <summary>
    ''' Shows a Yes/No/Cancel question with Yes as the default button. Only Yes returns True; No,
    ''' Cancel or closing the box writes the canceled status and returns False.
    ''' </summary>
    Private Function ConfirmFileDelete(sInfoText As String) As Boolean

        If MessageBox.Show(sInfoText, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) <> System.Windows.Forms.DialogResult.Yes Then
            WriteStatus(LOCAL.Text("SESFILES_REMOVING_CANCELED", "Removing files canceled"), False)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Applies localized texts to the title, to the columns of every file list, and to buttons,
    ''' labels, tooltips and menu items, then rebuilds the toolbar tooltips so their Source/Target
    ''' lines also change language. Label positions are recomputed from button sizes because
    ''' translated texts change widths.
    ''' </summary>
    Friend Sub CultureChanged()

        Dim lstTarget As ListView

        Text = LOCAL.Text("SESFILES_TITLE", "Files")

        For Each lstTarget In m_colFileLists.Values
            Dim sDirText As String = LOCAL.Text("SESFILES_LSTCOL_NAME", "Name")

            If lstTarget Is lstTutorFiles Then
                lstTutorFiles.Columns.Item(0).Text = LOCAL.Text("SESFILES_LSTCOL_NAME", "Name")
            Else
                ' Session lists show the session label after the padded name header, and the
                ' list's Tag must hold a numeric value for CInt. PadRight pads to a total width of
                ' 70 minus the text length, so "Name" (4 characters) becomes 66 characters before
                ' "[label]".
                lstTarget.Columns.Item(0).Text = sDirText.PadRight(70 - sDirText.Length, CChar(" ")) & "[" & BRAND.SES_LABEL(CInt(lstTarget.Tag)) & "]"
            End If


            lstTarget.Columns.Item(1).Text = LOCAL.Text("SESFILES_LSTCOL_SIZE", "Size")
            lstTarget.Columns.Item(2).Text = LOCAL.Text("SESFILES_LSTCOL_TYPE", "Type")
            lstTarget.Columns.Item(3).Text = LOCAL.Text("SESFILES_LSTCOL_DATE", "Date Modified")
            lstTarget.Columns.Item(4).Text = LOCAL.Text("SESFILES_LSTCOL_LAUNCHED", "Launched")
        Next


        btnMenu.ButtonToolTip = LOCAL.Text("SESFILES_MENU", "Settings")
        ' Set after the loop so the tutor list's fifth column shows its own "Launched to" text
        ' instead of the shared Launched text.
        lstTutorFiles.Columns.Item(4).Text = LOCAL.Text("SESFILES_LAUNCHED_TO", "Launched to")
        btnClose.ButtonText = LOCAL.Text("SESFILES_BTN_CLOSE", "Close")
        btnAll.ButtonText = LOCAL.Text("SESFILES_BTN_ALL", "All")

        ' The width is the measured text length plus 20, and lblSessionfiles is then placed 20 to
        ' the right of btnAll's right edge.
        btnAll.ButtonWidth = GetTextLength(btnAll.ButtonText) + 20
        btnCopytoTutor.ButtonText = LOCAL.Text("SESFILES_BTN_COPY", "Copy")
        btnCopytoSes.ButtonText = LOCAL.Text("SESFILES_BTN_COPY", "Copy")

        lblSessionfiles.Text = LOCAL.Text("SESFILES_SES", "Session files")
        lblSessionfiles.Left = btnAll.Right + 20
        lblTutorfiles.Text = LOCAL.Text("SESFILES_TUTOR", "Tutor files") & " "
        ' The tutor files label is placed 20 to the right of the copy-to-tutor button.
        lblTutorfiles.Left = btnCopytoTutor.Left + btnCopytoTutor.Width + 20

        ' Update toolbar button's tooltips
        btnCreateDir.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_CREATE_DIR", "Create new folder")
        btnDirUp.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_DIRUP", "Parent directory")
        btnPreview.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_PREVIEW", "Open selected files to myself")

        lnkWaitCancel.Text = LOCAL.Text("SESFILES_LNK_CANCEL", "Cancel")
        ' Recomputed after the text change so the link stays 8 pixels inside its parent's right
        ' edge.
        lnkWaitCancel.Left = lnkWaitCancel.Parent.Width - lnkWaitCancel.Width - 8

        ttip.SetToolTip(lnkWaitCancel, LOCAL.Text("SESFILES_TTIP_ABORT", "Abort file copying"))



        ' Update menu items' texts
        mnuSesFilesFolder.Text = LOCAL.Text("SESFILES_MENU_CHANGE_PATH", "Change session files location...")
        mnuRefreshLists.Text = LOCAL.Text("SESFILES_MENU_REFRESH", "Refresh lists                   F5")     '26 characters helps to display toolTip
        mnuCloseWin.Text = LOCAL.Text("SESFILES_MENU_CLOSE", "Close")
        mnuAddToHandouts.Text = LOCAL.Text("SESFILES_MENU_ADD_HANDOUT", "Add selected files to Handout files")
        mnuShowHandouts.Text = LOCAL.Text("SESFILES_MENU_SHOW_HANDOUT", "Show Handout files...")
        mnuPreview.Text = LOCAL.Text("SESFILES_MENU_PREVIEW", "Preview")
        mnuDelete.Text = LOCAL.Text("SESFILES_MENU_DELETE", "Delete")
        mnuCopyTo.Text = LOCAL.Text("SESFILES_MENU_COPYTO", "Copy to...")
        mnuCopyToClipboard.Text = LOCAL.Text("SESFILES_MENU_COPY", "Copy")
        mnuPasteClipboard.Text = LOCAL.Text("SESFILES_MENU_PASTE", "Paste")
        mnuCreateFolder.Text = LOCAL.Text("SESFILES_MENU_CREATEDIR", "Create folder")

        'Current tutor directory tooltip
        ttip.SetToolTip(lnkCurrentTutorFolder, LOCAL.Text("SESFILES_TTIP_CUR_TUTORDIR", "Current Tutor files folder") & vbNewLine & LOCAL.Text("SESFILES_TTIP_CLICKTOOPEN", "Click to open"))

        ' Called again because every toolbar tooltip is built from localized pieces.
        UpdateButtonTooltipsAndIcons()

        'Update texts in current visible controls
        Me.Refresh()


    End Sub


    ''' <summary>
    ''' Shows file closing dialog.
    ''' </summary>
    ''' <param name="bCloseAll">If True initializes dlg to be for closing all file on motherboard. Dialog's help button ToolTip will 
    ''' include "All" word in front of "files"</param>
    ''' <param name="bAllowSave">True = the files will be saved on motherboard, when closing</param>
    ''' <param name="bDeleteCopiedFile">True = the file that were temporary copied to motherboard from the user's student becomes old,
    ''' will be deleted after closing.</param>
    ''' <returns>True if the dialog was not canceled</returns>
    ''' <remarks></remarks>
    Private Function ShowSavingQuestion(bCloseAll As Boolean, ByRef bAllowSave As Boolean, ByRef bDeleteCopiedFile As Boolean) As Boolean

        ' The dialog's caption and info text come from the matching close button's tooltip: the
        ' part before the first vbNewLine becomes the caption and the rest becomes the text.
        ' Example: "Close all launched files from students" & vbNewLine & target text gives that
        ' sentence as the caption and the target text as the info text. The tooltip must contain
        ' vbNewLine, as UpdateButtonTooltipsAndIcons builds it; without it IndexOf returns -1 and
        ' Substring throws.
        Dim dlg As New frmFileCloseDialog
        Dim sText As String
        Dim sCaption As String

        If bCloseAll = True Then
            sCaption = btnCloseAllFiles.ButtonToolTip
            sCaption = sCaption.Substring(0, sCaption.IndexOf(vbNewLine, 0))
            ' Skips the two characters of vbNewLine; the length is what remains of the tooltip
            ' after it.
            sText = btnCloseAllFiles.ButtonToolTip.Substring(sCaption.Length + 2, btnCloseAllFiles.ButtonToolTip.Length - sCaption.Length - 2)
        Else
            sCaption = btnCloseFile.ButtonToolTip
            sCaption = sCaption.Substring(0, sCaption.IndexOf(vbNewLine, 0))
            sText = btnCloseFile.ButtonToolTip.Substring(sCaption.Length + 2, btnCloseFile.ButtonToolTip.Length - sCaption.Length - 2)
        End If

        dlg.Caption = sCaption
        dlg.InfoText = sText
        dlg.Owner = APPVIEW
        dlg.Text = LOCAL.Text("SESFILES_CLOSEDLG_TITLE", "Close launched files")
        dlg.Type = frmFileCloseDialog.CloseType.CloseOnly
        Dim dlgResult As System.Windows.Forms.DialogResult = dlg.ShowDialog

        ' The choices are read even after a cancel; callers stop when False is returned.
        bAllowSave = dlg.AllowSave
        bDeleteCopiedFile = dlg.DeleteFiles

        ' Disposed only after AllowSave and DeleteFiles have been read.
        dlg.Dispose()
        dlg = Nothing

        If dlgResult = System.Windows.Forms.DialogResult.Cancel Then
            WriteStatus(LOCAL.Text("SESFILES_CLOSING_CANCELED", "Closing files canceled"), False)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' With bStart True, sets m_bCreatingFolder, turns off full-row selection, allows label editing
    ''' and begins editing the list's last item, so the list must hold at least one item. With
    ''' False, it only resets the flag and the two list properties.
    ''' </summary>
    Private Sub StartListItemEdit(lTarget As System.Windows.Forms.ListView, bStart As Boolean)

        m_bCreatingFolder = bStart

        lTarget.FullRowSelect = Not bStart
        lTarget.LabelEdit = bStart

        If bStart = True Then
            lTarget.Items(lTarget.Items.Count - 1).BeginEdit()
        End If

    End Sub

    ''' <summary>
    ''' Sets toolbar tooltips and button icons based on current button state
    ''' </summary>
    ''' <remarks>When button is disabled icon is replaced with a disabled icon representing the former icon</remarks>
    Private Sub UpdateButtonTooltipsAndIcons()

        ' Builds the Source and Target suffixes from the selected list ID. The workstation's own
        ' ID means the tutor list and "ONLINE" means the online lessons list. Any other value is
        ' looked up as a session key and must exist in APPMODEL.Sessions.
        Dim sSource As String = LOCAL.Text("SESFILES_TTIP_SOURCE", "Source:") & " "
        Dim sTarget As String = LOCAL.Text("SESFILES_TTIP_TARGET", "Target:") & " "

        If m_sSelectedSesFilelistID.Equals(MYWORKSTATION.ID.ToString) Then
            sSource &= LOCAL.Text("SESFILES_TTIP_TUTORFILES", "Tutor files")
            sTarget &= LOCAL.Text("SESFILES_TTIP_TUTORFILES", "Tutor files")
        ElseIf m_sSelectedSesFilelistID.Equals("ONLINE") Then
            sSource &= "Anywhere " & LOCAL.Text("TUTOR_ANYWHERE_LESSONS", "lessons")
            sTarget &= "Anywhere " & LOCAL.Text("TUTOR_ANYWHERE_LESSONS", "lessons")
        Else
            Dim sLabel As String = APPMODEL.Sessions.Item(m_sSelectedSesFilelistID).Label
            sSource &= LOCAL.Text("SESFILES_TTIP_SESFILES", "Session files") & " "
            sSource &= sLabel
            sTarget &= LOCAL.Text("SESFILES_TTIP_SESFILES", "Session files") & " " & sLabel
        End If


        ' With a session list selected and the All tab pressed, the Add button turns into a menu
        ' button with a generic tooltip. Otherwise it adds directly to the current target.
        If Not m_sSelectedSesFilelistID.Equals(MYWORKSTATION.ID.ToString) And btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.DOWN Then
            btnAddFile.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_ADDFILES", "Add files to...")
            btnAddFile.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Menu
        Else
            btnAddFile.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_ADD_FILES", "Add files") & vbNewLine & sTarget
            btnAddFile.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Normal
        End If

        btnHandout.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_HANDOUT_FILES", "Handout files") & vbNewLine & sSource & vbNewLine & m_sSelectedTargetText
        btnAnywhere.ButtonToolTip = LOCAL.Text("TUTOR_ANYWHERE_LOGIN", "Login") & " Pridelio Anywhere"
        btnRemoveFile.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_REMOVE_SELECTED", "Remove selected files") & vbNewLine & sTarget
        btnPreview.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_PREVIEW", "Open selected files to myself") & vbNewLine & sSource
        btnLaunch.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_LAUNCH", "Launch selected files to students") & vbNewLine & sSource & vbNewLine & m_sSelectedTargetText

        ' The launch-from tooltip follows the application's file launch mode.
        If APPMODEL.FileLaunchMode = FileLaunchType.CopyAndLaunch Then        'Launch files from = Copy and launch files from
            btnLaunchFrom.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_COPYLAUNCH_FROM", "Copy and Launch files from...") & vbNewLine & m_sSelectedTargetText
        Else
            btnLaunchFrom.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_LAUNCH_FROM", "Launch files from...") & vbNewLine & m_sSelectedTargetText
        End If

        btnCopyLaunch.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_COPYLAUNCH_SELECTED", "Copy and Launch selected files") & vbNewLine & sSource & vbNewLine & m_sSelectedTargetText
        btnCloseFile.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_CLOSE", "Close selected files from students") & vbNewLine & sSource & vbNewLine & m_sSelectedTargetText
        btnCopytoSes.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_COPY_SELECTED", "Copy selected files") & vbNewLine & sSource & vbNewLine & LOCAL.Text("SESFILES_TTIP_TARGET", "Target:") & " " & LOCAL.Text("SESFILES_TTIP_SESFILES", "Session files") & " " & m_sSelectedSesLabel
        btnCopytoTutor.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_COPY_SELECTED", "Copy selected files") & vbNewLine & sSource & vbNewLine & LOCAL.Text("SESFILES_TTIP_TARGET", "Target:") & " " & LOCAL.Text("SESFILES_TTIP_TUTORFILES", "Tutor files")
        ' These tooltips keep a first line, vbNewLine, then detail lines, which is the form
        ' ShowSavingQuestion expects when it splits them.
        btnCloseAllFiles.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_CLOSE_ALL", "Close all launched files from students") & vbNewLine & m_sSelectedTargetText

        ' Update toolbar button icons based on button states
        If btnAddFile.Enabled = True Then
            btnAddFile.ButtonIconIndex = 44
        Else
            btnAddFile.ButtonIconIndex = 43
        End If

        If btnRemoveFile.Enabled = True Then
            btnRemoveFile.ButtonIconIndex = 46
        Else
            btnRemoveFile.ButtonIconIndex = 45
        End If

        If btnCopytoSes.Enabled = True Then
            btnCopytoSes.ButtonIconIndex = 17
        Else
            btnCopytoSes.ButtonIconIndex = 52
        End If

        If btnCopytoTutor.Enabled = True Then
            btnCopytoTutor.ButtonIconIndex = 16
        Else
            btnCopytoTutor.ButtonIconIndex = 51
        End If

        If btnPreview.Enabled = True Then
            btnPreview.ButtonIconIndex = 62
        Else
            btnPreview.ButtonIconIndex = 61
        End If

        If btnLaunch.Enabled = True Then
            btnLaunch.ButtonIconIndex = 66
        Else
            btnLaunch.ButtonIconIndex = 65
        End If

        If btnCopyLaunch.Enabled = True Then
            btnCopyLaunch.ButtonIconIndex = 58
        Else
            btnCopyLaunch.ButtonIconIndex = 57
        End If

        If btnLaunchFrom.Enabled = True Then
            btnLaunchFrom.ButtonIconIndex = 60
        Else
            btnLaunchFrom.ButtonIconIndex = 59
        End If

        If btnCloseFile.Enabled = True Then
            btnCloseFile.ButtonIconIndex = 56
        Else
            btnCloseFile.ButtonIconIndex = 55
        End If

        If btnCloseAllFiles.Enabled = True Then
            btnCloseAllFiles.ButtonIconIndex = 54
        Else
            btnCloseAllFiles.ButtonIconIndex = 53
        End If

        If btnCreateDir.Enabled = True Then
            btnCreateDir.ButtonIconIndex = 50
        Else
            btnCreateDir.ButtonIconIndex = 49
        End If

        If btnDirUp.Enabled = True Then
            btnDirUp.ButtonIconIndex = 48
        Else
            btnDirUp.ButtonIconIndex = 47
        End If

        If btnHandout.Enabled = True Then
            btnHandout.ButtonIconIndex = 68
        Else
            btnHandout.ButtonIconIndex = 69
        End If

    End Sub

    '************************************************************************************************
    ' File watching functions
    '************************************************************************************************

    Private Function FillFoldersCollection() As Boolean

        ' Rebuilds m_colDefaultFolders keyed by list ID. The tutor ID maps to the session files
        ' path plus TEXT_TUTOR_FOLDER, and each session ID maps to the path plus the upper-cased
        ' session label. Each entry's file list is refreshed as soon as its folder is added. With
        ' an empty path, the collection and the lists are left as they are.
        Dim sSubDir As String
        Dim s As clsSession

        If APPMODEL.SessionFilesPath.Length > 0 Then

            sSubDir = APPMODEL.SessionFilesPath & Path.DirectorySeparatorChar & TEXT_TUTOR_FOLDER
            m_colDefaultFolders.Clear()
            m_colDefaultFolders.Add(TUTOR_ID.ToString, sSubDir)
            UpdateFilelist(TUTOR_ID.ToString)

            For Each s In APPMODEL.Sessions.Values
                ' Example: session files path C:\S and a session labelled a give C:\S\A for that
                ' session's ID.
                sSubDir = Model.SessionFilesPath & Path.DirectorySeparatorChar & s.Label.ToUpper
                ' Add throws on a duplicate key, so session IDs must differ from each other and
                ' from TUTOR_ID.
                m_colDefaultFolders.Add(s.ID.ToString, sSubDir)
                UpdateFilelist(s.ID.ToString)

            Next

        End If

    End Function

    ''' <summary>
    ''' Sets the session files path
    ''' </summary>
    Private Sub SetSessionDefaultFolder()

        ' Recreates every file watcher. The old ones are removed first, then one watcher is made
        ' for the tutor folder under the workstation ID and one for each session folder, built as
        ' in FillFoldersCollection. Each session's folder is also passed to MySTM.SessionFolder.
        Dim s As clsSession

        Dim sSubDir As String

        ' Remove and dispose all created file watchers
        RemoveAllFileWatchers()

        If APPMODEL.SessionFilesPath.Length > 0 Then

            sSubDir = APPMODEL.SessionFilesPath & Path.DirectorySeparatorChar & TEXT_TUTOR_FOLDER
            CreateFileWatcher(MYWORKSTATION.ID.ToString, sSubDir)

            For Each s In Model.Sessions.Values
                sSubDir = Model.SessionFilesPath & Path.DirectorySeparatorChar & s.Label.ToUpper
                MySTM.SessionFolder(s, sSubDir, False)
                CreateFileWatcher(s.ID.ToString, sSubDir)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Creates and starts a FileSystemWatcher on sPath, sends created, changed, deleted, renamed
    ''' and error events to the form's handlers, and stores the watcher under sID. Any exception,
    ''' such as one from a folder that does not exist, is logged instead of thrown, so the form goes
    ''' on without that watcher.
    ''' </summary>
    Private Sub CreateFileWatcher(sID As String, sPath As String)

        Try
            ' Adds a trailing separator if one is missing, so paths passed with or without it are
            ' watched and logged the same way.
            If sPath.EndsWith(Path.DirectorySeparatorChar) = False Then
                sPath &= Path.DirectorySeparatorChar
            End If

            If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("Creating file watcher        ID: " & sID & "  Path: " & sPath)

            ' watcher is a form-level field that each call overwrites; the dictionary is what
            ' keeps a reference to every watcher created.
            watcher = New FileSystemWatcher With {.Path = sPath}

            ' Subdirectories are watched only when the ID equals TUTOR_ID; session folders are
            ' watched at their top level only.
            If sID.Equals(TUTOR_ID.ToString) Then
                watcher.IncludeSubdirectories = True
            End If

            ' Add event handlers.

            watcher.NotifyFilter = NotifyFilters.FileName Or NotifyFilters.Attributes Or NotifyFilters.Size Or NotifyFilters.LastWrite Or NotifyFilters.LastAccess Or NotifyFilters.Security

            AddHandler watcher.Created, AddressOf FileWatcherEventHandler
            AddHandler watcher.Changed, AddressOf FileWatcherEventHandler
            AddHandler watcher.Deleted, AddressOf FileWatcherEventHandler
            AddHandler watcher.Renamed, AddressOf FileWatcherRenameEventHandler
            AddHandler watcher.Error, AddressOf FileWatcherErrorEventHandler

            ' Begin watching.
            watcher.EnableRaisingEvents = True

            ' On a duplicate ID the new watcher is already running but is not stored, and the
            ' existing entry stays.
            If m_colFileWatchers.ContainsKey(sID) = False Then
                m_colFileWatchers.Add(sID, watcher)
            Else
                APPLOG.WriteLine("Watcher already exists in collection !!!")
            End If

            APPLOG.WriteLine("Created file watcher         ID: " & sID & "  Path: " & sPath)
        Catch ex As Exception
            ' Sets APPMODEL.OwnExceptionHandling before the exception is passed to LogException.
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Sub

#End Region

End Class
