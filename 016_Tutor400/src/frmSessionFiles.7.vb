' Handles mouse, keyboard, drag-and-drop, clipboard and context-menu events for the form's file
' list views: the tutor list and the session lists, which are kept in m_colFileLists and keyed by
' each list's Tag string. Most handlers find the folder from the list's ID. The tutor ID maps to
' m_oCurrentTutorDirectory, and any other ID maps to its entry in m_colDefaultFolders. The files
' then go to CopyFile, DeleteSelectedFiles or AddFiles, and results are reported through
' WriteStatus. Two shared fields connect the handlers: m_sSelectedSesFilelistID holds the last
' focused or clicked list, and m_sSelectedMouseUpFilelistID holds the list the context menu was
' opened on, which the menu click handlers read later. While m_bCreatingFolder is set, most list
' handlers do nothing; lstTutorFiles_AfterLabelEdit creates the folder and enables
' tmrTutorFilesUpdate, whose tick reloads the tutor list.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports Pridelio.GUICommon
Imports Pridelio.Applications.Common
Imports Pridelio.STM
Imports Pridelio.STM.CommandMessages
Imports DRM.Common

Partial Public Class frmSessionFiles
    Inherits System.Windows.Forms.Form

#Region "Not Graphically Designed Codes"

    ''' <summary>
    ''' Handles the ListView.ItemDrag event on either lstTutorFiles or lstSesFiles list views. 
    ''' </summary>
    Private Sub ListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstTutorFiles.ItemDrag
        ' No drag starts while m_bCreatingFolder is set, that is, during the folder-name edit that
        ' lstTutorFiles_AfterLabelEdit finishes.
        If m_bCreatingFolder Then
            Exit Sub
        End If

        Dim oListView As ListView
        Dim oListViewItem As ListViewItem
        Dim sFiles As String()
        Dim nCounter As Int32
        Dim sFi As String
        Dim oDataObject As DataObject

        oListView = DirectCast(sender, ListView)

        ' The array is sized to the selection count, and nCounter fills its slots in order, only
        ' for items whose Tag is a file or a folder.
        ReDim sFiles(oListView.SelectedItems.Count - 1)
        nCounter = 0

        For Each oListViewItem In oListView.SelectedItems
            sFi = ""

            ' Each item is classified by comparing the runtime type of its Tag with the type of
            ' m_oFile or m_oDir, which the casts show to be FileInfo and DirectoryInfo; any other
            ' Tag leaves sFi empty and the item is skipped.
            If oListViewItem.Tag.GetType Is m_oFile.GetType Then sFi = DirectCast(oListViewItem.Tag, IO.FileInfo).FullName
            If oListViewItem.Tag.GetType Is m_oDir.GetType Then sFi = DirectCast(oListViewItem.Tag, IO.DirectoryInfo).FullName

            If sFi.Length > 0 Then
                sFiles(nCounter) = sFi
                nCounter = nCounter + 1
            End If
        Next

        oDataObject = New DataObject()
        ' The paths are offered in the standard FileDrop format with auto-conversion on, so
        ' Explorer and other drop targets can read them; Copy is the only effect allowed, so a
        ' drop never moves the source files.
        oDataObject.SetData(DataFormats.FileDrop, True, sFiles)
        ' DoDragDrop does not return until the drop completes or is cancelled.
        oListView.DoDragDrop(oDataObject, DragDropEffects.Copy)
    End Sub

    ''' <summary>Handles the ListView.GotFocus event on either lstTutorFiles or lstSesFiles list views. </summary>
    Private Sub ListView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTutorFiles.GotFocus
        If m_bCreatingFolder Then
            Exit Sub
        End If

        Dim oListView As ListView
        Dim oSender As ListView

        ' Of all lists, only the focused one shows its selection and becomes
        ' m_sSelectedSesFilelistID (its Tag); every other list gets a white background and hides
        ' its selection, so only one list looks active.
        For Each oListView In m_colFileLists.Values

            '// Find and set focus to selected file list
            If oListView Is sender Then
                oListView.HideSelection = False
                oSender = DirectCast(sender, ListView)
                oSender.Refresh()
                m_sSelectedSesFilelistID = CStr(oSender.Tag)
            Else
                oListView.BackColor = Color.White
                oListView.HideSelection = True
            End If
        Next oListView

        ' Runs the selection handler so the button states match the list that has just received
        ' focus.
        ListView_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Handles the ListView.KeyDown event on either lstTutorFiles or lstSesFiles list views. 
    ''' Deletes the selected files if user presses key Delete. 
    ''' </summary>
    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' This handler has no Handles clause, so it only runs for lists it is attached to at run
        ' time.
        If e.KeyCode = Keys.Delete Then
            Dim oListView As New ListView
            oListView = DirectCast(sender, ListView)
            ' The list's ID is recorded before tooltips are updated and files are deleted, so both
            ' steps see this list as the selected session list.
            m_sSelectedSesFilelistID = CStr(oListView.Tag)
            UpdateButtonTooltipsAndIcons()
            DeleteSelectedFiles(oListView)

            oListView.Focus()
        End If
    End Sub

    ''' <summary>Handles the ListView.SelectedIndexChanged event on either lstTutorFiles or lstSesFiles list views. </summary>
    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTutorFiles.SelectedIndexChanged
        ' Selection events raised before the form finishes loading (m_bFormLoaded is False) are
        ' ignored, so buttons are not touched before they are set up.
        If Not m_bFormLoaded Then
            Exit Sub
        End If

        Dim oListView As ListView

        oListView = DirectCast(sender, ListView)

        ' The copy direction follows the list. A selection in the tutor list enables
        ' copy-to-session; a selection in any other list enables copy-to-tutor. The opposite
        ' button is disabled in both cases.
        If oListView Is lstTutorFiles Then
            If m_bCreatingFolder Then
                Exit Sub
            Else
                btnCopytoSes.Enabled = (oListView.SelectedItems.Count > 0)
                btnCopytoTutor.Enabled = False
            End If
        Else

            If oListView Is lstSesFiles Then
                btnCopytoTutor.Enabled = (lstSesFiles.SelectedItems.Count > 0)
                btnCopytoSes.Enabled = False
            Else
                btnCopytoTutor.Enabled = (oListView.SelectedItems.Count > 0)
                btnCopytoSes.Enabled = False
            End If
        End If

        ' The enabled copy button is raised to the top of the z-order, so it shows above the other
        ' where the two overlap.
        If btnCopytoTutor.Enabled Then btnCopytoTutor.BringToFront()
        If btnCopytoSes.Enabled Then btnCopytoSes.BringToFront()

        ' These session buttons depend only on the connection state; Launch also requires
        ' m_bSessionFoldersShared.
        btnCloseFile.Enabled = APPMODEL.Connected
        btnCloseAllFiles.Enabled = APPMODEL.Connected
        btnLaunchFrom.Enabled = APPMODEL.Connected
        btnLaunch.Enabled = APPMODEL.Connected And m_bSessionFoldersShared
        btnCopyLaunch.Enabled = APPMODEL.Connected

        '// <DirUp> button is enabled only if current tutor directory is not the
        '// default tutor directory (e.g. C:\TUTOR400\CONTENT\KRI01)
        If m_oCurrentTutorDirectory IsNot Nothing Then
            ' DirUp is enabled only when the browsed folder differs from the tutor default folder
            ' by exact, case-sensitive string comparison.
            btnDirUp.Enabled = (Not m_oCurrentTutorDirectory.FullName.Equals(m_colDefaultFolders.Item(TUTOR_ID.ToString)))
            If btnDirUp.Enabled Then
                Dim oStr As String = m_oCurrentTutorDirectory.FullName
                ' A backslash is appended before comparing with DRM.Common.GetContentLocation().
                ' For example, "...\CONTENT" becomes "...\CONTENT\", and DirUp is disabled when
                ' this string equals the content location exactly.
                If Not oStr.EndsWith("\") Then oStr += "\"
                btnDirUp.Enabled = (Not oStr.Equals(DRM.Common.GetContentLocation()))
            End If
        Else
            btnDirUp.Enabled = False
        End If

        UpdateButtonTooltipsAndIcons()
    End Sub
    ''' <summary>
    ''' Show a context menu when the user right-clicks on top of 
    ''' either list view control on this form.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">A MouseEventArgs 
    ''' that contains the 
    ''' event data.</param>
    Private Sub ListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstTutorFiles.MouseUp
        If m_bCreatingFolder Then
            Exit Sub
        End If

        ' For the list tagged "ONLINE", a mouse-up only records that list as selected and no menu
        ' is shown.
        If DirectCast(sender, ListView).Tag Is "ONLINE" Then
            m_sSelectedSesFilelistID = "ONLINE"
            Exit Sub
        End If

        Dim oClipboardContent As DataObject

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim oListView As ListView
            oListView = DirectCast(sender, ListView)

            ' With nothing selected, only Create folder (tutor list only) and Paste can be used,
            ' and Paste only when the clipboard holds FileDrop data.
            If oListView.SelectedItems.Count = 0 Then
                ' enable menu items if tutor folder
                If oListView Is lstTutorFiles Then
                    mnuCreateFolder.Visible = True
                    mnuCreateFolder.Enabled = True
                    mnuSep2.Visible = True
                    mnuDelete.Enabled = False
                    mnuPreview.Enabled = False
                    mnuCopyTo.Enabled = False
                Else ' disable menu items if session folder
                    mnuCreateFolder.Visible = False
                    mnuCreateFolder.Enabled = False
                    mnuSep2.Visible = False
                    mnuDelete.Enabled = False
                    mnuPreview.Enabled = False
                    mnuCopyTo.Enabled = False
                End If
                ' The clipboard is read each time the menu opens, so Paste reflects whatever
                ' another program copied last.
                oClipboardContent = DirectCast(Clipboard.GetDataObject(), DataObject)
                mnuPasteClipboard.Enabled = oClipboardContent.GetDataPresent(DataFormats.FileDrop)
                mnuCopyToClipboard.Enabled = False
                cmnuFileOperations.Show(oListView, New Point(e.X, e.Y))
            Else
                ' With items selected, Copy to clipboard, Delete, Preview and Copy to are enabled,
                ' and Paste is disabled; Create folder and its separator are shown only for the
                ' tutor list.
                mnuPasteClipboard.Enabled = False
                mnuCopyToClipboard.Enabled = True
                ' enable menu items if tutor folder
                If oListView Is lstTutorFiles Then
                    mnuSep2.Visible = True
                    mnuCreateFolder.Visible = True
                    mnuCreateFolder.Enabled = True
                    mnuDelete.Enabled = True
                    mnuPreview.Enabled = True
                    mnuCopyTo.Enabled = True
                    m_sSelectedSesFilelistID = oListView.Tag.ToString
                Else ' disable menu items if session folder
                    mnuSep2.Visible = False
                    mnuCreateFolder.Visible = False
                    mnuDelete.Enabled = True
                    mnuPreview.Enabled = True
                    mnuCopyTo.Enabled = True
                    m_sSelectedSesFilelistID = oListView.Tag.ToString
                End If
                mnuPasteClipboard.Enabled = False
                cmnuFileOperations.Show(oListView, New Point(e.X, e.Y))
            End If
            ' mnuCopyTo_Click, mnuPasteClipboard_Click and mnuCopyToClipboard_Click read this ID
            ' to decide whether they work on the tutor list or on the selected session list.
            m_sSelectedMouseUpFilelistID = oListView.Tag.ToString
        End If
    End Sub

    ''' <summary>
    ''' Finishes the label edit used to name a new tutor subfolder. When e.Label is Nothing the text
    ''' was not changed, so the item's current text is taken as the name.
    ''' </summary>
    Private Sub lstTutorFiles_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstTutorFiles.AfterLabelEdit
        Dim sNewName As String

        If e.Label Is Nothing Then
            sNewName = lstTutorFiles.SelectedItems(0).Text
        Else
            sNewName = e.Label
        End If

        ' Surrounding spaces are removed, so a name made only of spaces counts as empty.
        sNewName = sNewName.Trim

        If sNewName.Length = 0 Then
            '// Label contains no characters, which indicates that user wants to cancel the edit mode
            APPLOG.WriteLine("Creating new sub directory failed. Given directory name was empty string.")
            MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDERNAME_ERR", "Empty folder name cannot be accepted. Please try again with a folder name."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            m_sFolderCreateResultText = LOCAL.Text("SESFILES_FOLDERCREATE_CANCELED", "Creating new folder canceled")
            ' Each exit path ends edit mode and enables tmrTutorFilesUpdate; the timer's tick then
            ' restores the tutor list.
            StartListItemEdit(lstTutorFiles, False)
            tmrTutorFilesUpdate.Enabled = True
            Exit Sub
        End If

        If m_bCreatingFolder Then
            Dim oDirs As DirectoryInfo()
            ' Existing subfolders are checked with an exact, case-sensitive Equals on the name. A
            ' match shows an error and cancels creation.
            oDirs = m_oCurrentTutorDirectory.GetDirectories
            For nDircounter As Integer = 0 To oDirs.Length - 1
                If oDirs(nDircounter).Name.Equals(sNewName) Then
                    APPLOG.WriteLine("Creating new sub directory failed. Given directory exists.")
                    MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDERNAME_ERR_2", "Folder already exists. Please try again with another name.") & vbCrLf & vbCrLf & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & "  " & sNewName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    m_sFolderCreateResultText = LOCAL.Text("SESFILES_FOLDERCREATE_CANCELED", "Creating new folder canceled")
                    StartListItemEdit(lstTutorFiles, False)
                    tmrTutorFilesUpdate.Enabled = True
                    Exit Sub
                End If
            Next

            Try
                APPLOG.WriteLine("Creating new sub directory   " & m_oCurrentTutorDirectory.FullName & IO.Path.DirectorySeparatorChar & sNewName)
                ShowWaitInfo(True, LOCAL.Text("SESFILES_FOLDERCREATE_2", "Creating new folder, please wait..."))
                m_oCurrentTutorDirectory.CreateSubdirectory(sNewName)
                m_sFolderCreateResultText = LOCAL.Text("SESFILES_FOLDERCREATE_DONE", "Creating new folder done")
                ' The new name is kept so the timer tick can pass it to UpdateFilelist when the
                ' tutor list is reloaded.
                m_sNewSubFolderName = sNewName
                APPLOG.WriteLine("Sub directory created        " & m_oCurrentTutorDirectory.FullName & sNewName)

            Catch ex As Exception
                ' Like the other catch blocks here, APPMODEL.OwnExceptionHandling is set before
                ' the exception is logged and shown.
                APPMODEL.OwnExceptionHandling = True
                LogException(ex)
                m_sFolderCreateResultText = LOCAL.Text("SESFILES_FOLDERCREATE_FAILED", "Creating new folder failed")
                ShowWaitInfo(False, "")
                MessageBox.Show(LOCAL.Text("SESFILES_FOLDERCREATE_FAILED", "Creating new folder failed") & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Finally
                ' The Finally block runs after both success and failure, so edit mode always ends
                ' and the timer is always enabled on this path.
                StartListItemEdit(lstTutorFiles, False)
                tmrTutorFilesUpdate.Enabled = True
            End Try
        End If

        If m_bRenaming Then
        End If
    End Sub

    Private Sub lstTutorFiles_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstTutorFiles.ColumnClick
        ' A new comparer is made on each click: column index 3 is sorted as dates, and every other
        ' column is sorted as strings.
        If e.Column = 3 Then
            lstTutorFiles.ListViewItemSorter = New clsListViewItemComparer(e.Column, lstTutorFiles, clsListViewItemComparer.ColumnObjectType.TypeDateTime)
        Else
            lstTutorFiles.ListViewItemSorter = New clsListViewItemComparer(e.Column, lstTutorFiles, clsListViewItemComparer.ColumnObjectType.TypeString)
        End If
    End Sub

    Private Sub lstTutorFiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstTutorFiles.KeyDown
        ' Delete is ignored during folder creation. The list deleted from is always the one stored
        ' under TUTOR_ID, not the sender.
        If Not m_bCreatingFolder Then
            If e.KeyCode = Keys.Delete Then
                Dim oListView As New ListView

                oListView = DirectCast(m_colFileLists.Item(TUTOR_ID.ToString), ListView)
                DeleteSelectedFiles(oListView)

                oListView.Focus()
            End If
        End If
    End Sub

    Private Sub lstTutorFiles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTutorFiles.Resize
        If m_bFormLoaded Then
        End If
    End Sub

    Private Sub mnuSesFilesFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSesFilesFolder.Click
        ' UpdateTarget(True) runs before both lists are reloaded, so the reload uses the updated
        ' target.
        UpdateTarget(True)
        RefreshLists()
    End Sub

    Private Sub mnuRefreshLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshLists.Click
        RefreshLists()
    End Sub

    Private Sub mnuCloseWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCloseWin.Click
        Me.Close()
    End Sub

    Private Sub mnuPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreview.Click
        ' The preview routine is called with Nothing, while the delete and create-folder items
        ' pass their own buttons.
        btnPreview_ButtonMouseClick(Nothing)
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        btnRemoveFile_ButtonMouseClick(btnRemoveFile)
    End Sub

    Private Sub mnuCreateFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateFolder.Click
        btnCreateDir_ButtonMouseClick(btnCreateDir)
    End Sub

    Private Sub mnuRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Copies the selected files of the list the context menu was opened on into a folder picked
    ''' with SelectFolder. Nothing happens if the picker returns False.
    ''' </summary>
    Private Sub mnuCopyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyTo.Click
        Dim oItem As ListViewItem
        Dim nSelectCount As Integer
        Dim bCancel As Boolean
        Dim bResult As Boolean
        Dim sTargetDir As String = ""

        If SelectFolder(sTargetDir) Then

            Dim sFileListID As String
            Dim sSourceDir As String

            If m_sSelectedMouseUpFilelistID.Equals(TUTOR_ID.ToString) Then
                sFileListID = TUTOR_ID.ToString
                sSourceDir = m_oCurrentTutorDirectory.FullName
            Else
                sFileListID = m_sSelectedSesFilelistID
                sSourceDir = CStr(m_colDefaultFolders.Item(sFileListID))
            End If

            ' The target is compared with the list's source folder by exact string match. For the
            ' tutor list this is the folder being browsed.
            If sSourceDir.Equals(sTargetDir) Then
                WriteStatus(LOCAL.Text("SESFILES_FILECOPY_DISCARDED_LONG", "Copying discarded. Cannot copy file onto itself!"), True)
                Exit Sub
            Else
                Dim oListView As New ListView

                oListView = DirectCast(m_colFileLists.Item(sFileListID), ListView)

                ' Only selected items tagged with FileInfo are copied and counted; folders are
                ' skipped. The loop stops at the first copy that fails or is cancelled, so later
                ' files are not tried.
                For Each oItem In oListView.Items
                    If oItem.Selected AndAlso oItem.Tag.GetType Is m_oFile.GetType Then
                        Dim oFile As IO.FileInfo = DirectCast(oItem.Tag, IO.FileInfo)
                        nSelectCount += 1
                        bResult = CopyFile(oFile, sTargetDir, "", bCancel)
                        If Not bResult Then
                            Exit For
                        End If
                    End If
                Next

                ' The last CopyFile result decides the message. For example, with three files
                ' selected and the second failing, nSelectCount is 2, bResult is False, and
                ' "failed" or "canceled" is shown depending on bCancel.
                If nSelectCount = 0 Then
                    WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
                ElseIf Not bResult Then
                    If bCancel Then
                        WriteStatus(LOCAL.Text("SESFILES_COPYING_CANCELED", "Copying file canceled"), False)
                    Else
                        WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pastes clipboard paths into the folder of the list the menu was opened on. Unlike Copy to,
    ''' each path is handled on its own, so one failure does not stop the rest.
    ''' </summary>
    Private Sub mnuPasteClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPasteClipboard.Click
        Dim oClipboardContent As DataObject
        oClipboardContent = DirectCast(Clipboard.GetDataObject(), DataObject)

        If oClipboardContent.GetDataPresent(DataFormats.FileDrop) Then
            Dim oListView As New ListView
            Dim sFiles As String()
            Dim nFileCounter As Int32
            Dim oFile As IO.FileInfo
            Dim sTargetFolderListID As String
            Dim sTargetDir As String
            Dim bCanceled As Boolean

            If m_sSelectedMouseUpFilelistID.Equals(TUTOR_ID.ToString) Then
                sTargetFolderListID = TUTOR_ID.ToString
                sTargetDir = m_oCurrentTutorDirectory.FullName
            Else
                sTargetFolderListID = m_sSelectedSesFilelistID
                sTargetDir = CStr(m_colDefaultFolders.Item(sTargetFolderListID))
            End If

            sFiles = DirectCast(oClipboardContent.GetData(DataFormats.FileDrop), String())

            For nFileCounter = 0 To sFiles.Length - 1
                oFile = New IO.FileInfo(sFiles(nFileCounter))
                ' A path that is neither an existing file nor an existing folder reports a failure
                ' and is skipped. This check comes first, so GetAttributes below only sees
                ' existing paths.
                If Not oFile.Exists AndAlso Not IO.Directory.Exists(oFile.FullName) Then
                    WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True)
                    Continue For
                End If
                ' Folders are rejected: only the Directory bit of the attributes is tested.
                If (IO.File.GetAttributes(oFile.FullName) And IO.FileAttributes.Directory).Equals(IO.FileAttributes.Directory) Then
                    WriteStatus(LOCAL.Text("SESFILES_FOLDERCOPY_DISCARDED", "Copying folder is not supported!"), True)
                    Continue For
                End If
                ' A file whose parent folder equals the target string exactly would be copied onto
                ' itself, so it is refused.
                If oFile.Directory.FullName.Equals(sTargetDir) Then
                    WriteStatus(LOCAL.Text("SESFILES_FILECOPY_DISCARDED_LONG", "Copying discarded. Cannot copy file onto itself!"), True)
                Else

                    If Not CopyFile(oFile, sTargetDir, sTargetFolderListID, bCanceled) Then
                        If bCanceled Then
                            WriteStatus(LOCAL.Text("SESFILES_COPYING_CANCELED", "Copying file canceled"), False)
                        Else
                            WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Puts the full paths of the selected files and folders on the clipboard in FileDrop format,
    ''' the format mnuPasteClipboard_Click and Explorer accept.
    ''' </summary>
    Private Sub mnuCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyToClipboard.Click
        Dim nCounter As Int32 = 0
        Dim sFileListID As String
        Dim oListView As ListView
        Dim oItem As ListViewItem

        If m_sSelectedMouseUpFilelistID.Equals(TUTOR_ID.ToString) Then
            sFileListID = TUTOR_ID.ToString
        Else
            sFileListID = m_sSelectedSesFilelistID
        End If
        oListView = DirectCast(m_colFileLists.Item(sFileListID), ListView)

        If oListView.SelectedItems.Count > 0 Then
            Dim sFiles(oListView.SelectedItems.Count - 1) As String
            For Each oItem In oListView.SelectedItems
                Dim sFi As String = ""

                If oItem.Tag.GetType Is m_oFile.GetType Then sFi = DirectCast(oItem.Tag, IO.FileInfo).FullName
                If oItem.Tag.GetType Is m_oDir.GetType Then sFi = DirectCast(oItem.Tag, IO.DirectoryInfo).FullName

                If sFi.Length > 0 Then
                    sFiles(nCounter) = sFi
                    nCounter = nCounter + 1
                End If
            Next

            Dim oDataObject As DataObject = New DataObject()

            oDataObject.SetData(DataFormats.FileDrop, True, sFiles)
            System.Windows.Forms.Clipboard.SetDataObject(oDataObject)
        End If
    End Sub

    Private Sub mnuAddToSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddToSession.Click
        Dim sTargetDir As String

        ' The target is the default folder of the currently selected session list; AddFiles gets
        ' both the folder and the list ID.
        sTargetDir = CStr(m_colDefaultFolders.Item(m_sSelectedSesFilelistID))
        AddFiles(sTargetDir, m_sSelectedSesFilelistID)
    End Sub

    ''' <summary>
    ''' Adds files to all students in the session (used when multiple students are selected)
    ''' </summary>
    Private Sub mnuAddToAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddToAll.Click
        AddFilesToAllSessions()
    End Sub

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' Each tick clears the status line.
        lblStatus.Text = ""
    End Sub

    ''' <summary>
    ''' The timer disables itself first, so each folder-name edit gives exactly one tick. The tick
    ''' shows the result text set in AfterLabelEdit, removes the list's last item, restores full-row
    ''' and multi-select, and reloads the tutor list.
    ''' </summary>
    Private Sub tmrTutorFilesUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTutorFilesUpdate.Tick
        tmrTutorFilesUpdate.Enabled = False
        WriteStatus(m_sFolderCreateResultText, False)
        lstTutorFiles.Items.RemoveAt(lstTutorFiles.Items.Count - 1)
        lstTutorFiles.FullRowSelect = True
        lstTutorFiles.MultiSelect = True
        UpdateFilelist(TUTOR_ID.ToString, m_sNewSubFolderName)
        ShowWaitInfo(False, "")
    End Sub

    Private Sub lnkWaitClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkWaitCancel.Click
        ' ELP-562 replace abort() with: 1. remove any queued up copy jobs 2. call abort only if copy isn't just finishing
        Try
            ' remove any queued up copy jobs
            m_colCopyFiles.Clear()
            ' Both copy queues are emptied before anything else, so no further queued job starts
            ' after the current one.
            m_colCopyingFiles.Clear()

            ' The worker is aborted only when its state is exactly Running; in any other state the
            ' wait panel is simply hidden.
            ShowWaitInfo(True, LOCAL.Text("SESFILES_ABORTING", "Aborting file copying, please wait..."))
            ' if copy isn't just finishing
            If threadCopyFile.ThreadState = System.Threading.ThreadState.Running Then
                If APPMODEL.ExtremeLogging Then
                    APPLOG.WriteLine("Aborting thread" & vbTab & vbTab & " " & threadCopyFile.Name)
                End If

                ' Abort raises a ThreadAbortException inside the copy thread.
                threadCopyFile.Abort()

                If APPMODEL.ExtremeLogging Then
                    APPLOG.WriteLine("Aborted thread" & vbTab & vbTab & " " & threadCopyFile.Name)
                End If
            Else
                ShowWaitInfo(False, "")
            End If
        Catch ex As Exception
            ' Any failure while cancelling is logged only and not shown to the user.
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Sub

    Private Sub lnkClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        ' The player GUI is hidden before mySTM closes the player.
        ShowPlayerGUI(False)
        mySTM.PlayerClose()
    End Sub

    Private Sub lnkCurrentTutorFolder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCurrentTutorFolder.LinkClicked
        If m_oCurrentTutorDirectory IsNot Nothing Then
            ' A new DirectoryInfo is made because a FileSystemInfo caches Exists; this way a
            ' folder deleted since it was browsed is detected.
            Dim oCurrentTutorDirectoryInfo As New System.IO.DirectoryInfo(m_oCurrentTutorDirectory.FullName)
            If oCurrentTutorDirectoryInfo.Exists Then
                Try
                    WriteStatus(LOCAL.Text("SESFILES_OPENING_FOLDER", "Opening folder"), False, False)
                    ' Passing a folder path to Process.Start opens it with the shell's default
                    ' handler.
                    System.Diagnostics.Process.Start(m_oCurrentTutorDirectory.FullName.ToString)
                    WriteStatus(LOCAL.Text("SESFILES_OPENING_FOLDER_DONE", "Opening folder done"), False)
                Catch ex As Exception
                    APPMODEL.OwnExceptionHandling = True
                    LogException(ex)
                Finally
                    ' Focus goes back to the selected file list even when opening the folder
                    ' failed.
                    SetFocusToSelectedFileList()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts two kinds of drop: file paths (FileDrop), which are copied into the list's folder,
    ''' and a browser link (FileGroupDescriptor plus text), which is saved as a .url shortcut.
    ''' </summary>
    Private Sub ListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstTutorFiles.DragDrop
        Dim i As Int32
        Dim bCanceled As Boolean
        Dim oFile As IO.FileInfo
        Dim sTargetDir As String

        '// Files are copied from OS Explorer to TutorFiles listview control.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim oNewFiles() As String
            oNewFiles = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            For i = 0 To oNewFiles.Length - 1
                oFile = New IO.FileInfo(oNewFiles(i))
                ' The target folder comes from the list's Tag: the tutor ID means the browsed
                ' tutor folder, and any other ID is looked up in m_colDefaultFolders.
                Dim oListView As ListView = DirectCast(sender, ListView)
                If TUTOR_ID.ToString.Equals(CStr(oListView.Tag)) Then
                    sTargetDir = m_oCurrentTutorDirectory.FullName
                Else
                    sTargetDir = CStr(m_colDefaultFolders.Item(CStr(oListView.Tag)))
                End If

                If (IO.File.GetAttributes(oFile.FullName) And IO.FileAttributes.Directory).Equals(IO.FileAttributes.Directory) Then
                    WriteStatus(LOCAL.Text("SESFILES_FOLDERCOPY_DISCARDED", "Copying folder is not supported!"), True)
                    Continue For
                End If

                ' Files already in the target folder are skipped without a status message, unlike
                ' the paste path.
                If Not (oFile.Directory.FullName.Equals(sTargetDir)) Then '// Do not allow copying file onto itself.
                    If Not CopyFile(oFile, sTargetDir, CStr(oListView.Tag), bCanceled) Then
                        If bCanceled Then
                            WriteStatus(LOCAL.Text("SESFILES_COPYING_CANCELED", "Copying file canceled"), False)
                        Else
                            WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True)
                        End If
                    End If
                End If
            Next

        Else
            '// Shortcuts (urls) are copied (created) from IE to Tutor Files.
            If e.Data.GetDataPresent("FileGroupDescriptor") Then

                Try
                    ' The link's text is required as plain string data; it becomes the URL line of
                    ' the shortcut.
                    If Not e.Data.GetDataPresent(GetType(System.String)) Then
                        WriteStatus(LOCAL.Text("HW_STATUS_NOTACCEPTEDFILE", "Dropped item was not an acceptable file!"), True, True)
                        Exit Sub
                    End If
                    Dim sFileContents As String = CStr(e.Data.GetData(GetType(System.String)))

                    Dim oMemoryStream As System.IO.MemoryStream = DirectCast(e.Data.GetData("FileGroupDescriptor"), System.IO.MemoryStream)
                    Dim byFileDescriptor As Byte() = New [Byte](CInt(oMemoryStream.Length)) {}
                    oMemoryStream.Read(byFileDescriptor, 0, byFileDescriptor.Length)
                    oMemoryStream.Close()
                    Dim pFileDescriptor As IntPtr = AllocHGlobal(byFileDescriptor.Length)
                    ' The first 4 bytes of a FILEGROUPDESCRIPTOR hold the item count, so copying
                    ' from offset 4 puts the first FILEDESCRIPTORA at the buffer start; only the
                    ' first dropped item is used.
                    Copy(byFileDescriptor, 4, pFileDescriptor, byFileDescriptor.Length - 4)
                    Dim oObject As New Object()
                    oObject = PtrToStructure(pFileDescriptor, GetType(NativeMethods.FILEDESCRIPTORA))
                    ' The unmanaged buffer is freed right after marshaling, since PtrToStructure
                    ' has already built a managed structure from it.
                    FreeHGlobal(pFileDescriptor)
                    Dim oFd As NativeMethods.FILEDESCRIPTORA = DirectCast(oObject, NativeMethods.FILEDESCRIPTORA)
                    Dim sFname As String = oFd.cFileName
                    Dim sExt As String = ""
                    Dim oListView As ListView = DirectCast(sender, ListView)
                    If TUTOR_ID.ToString.Equals(CStr(oListView.Tag)) Then
                        sTargetDir = m_oCurrentTutorDirectory.FullName
                    Else
                        sTargetDir = CStr(m_colDefaultFolders.Item(CStr(oListView.Tag)))
                    End If
                    ' ".url" is added unless the name already ends with it, ignoring case. For
                    ' example, "Home" becomes "Home.url", and "Home.URL" stays unchanged.
                    If Not sFname.Substring(sFname.Length - 4, 4).ToUpperInvariant.Equals(".url".ToUpperInvariant) Then
                        sExt = ".url"
                    End If
                    sFname = sTargetDir & Path.DirectorySeparatorChar & sFname & sExt

                    oFile = New IO.FileInfo(sFname)
                    ' If the file exists, the user confirms overwriting (with a read-only variant
                    ' of the question). OK clears the attributes and deletes the file; Cancel
                    ' stops the drop.
                    If oFile.Exists Then
                        Dim eResult As Windows.Forms.DialogResult
                        If (IO.File.GetAttributes(oFile.FullName) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                            eResult = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILE_EXISTS_AND_RO", "File already exists and it is read-only. Overwrite?") & vbCrLf + _
                                                        vbCrLf & LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & oFile.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, _
                                                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                        Else
                            eResult = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILEEXISTS", "File already exists. Overwrite?") & vbCrLf + _
                                                        vbCrLf & LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & oFile.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, _
                                                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                        End If
                        If eResult = Windows.Forms.DialogResult.OK Then
                            IO.File.SetAttributes(oFile.FullName, IO.FileAttributes.Normal)
                            IO.File.Delete(oFile.FullName)
                        Else
                            WriteStatus(LOCAL.Text("SESFILES_ADDING_CANCELED", "Adding files canceled"), False)
                            Exit Sub
                        End If
                    End If

                    ' Writes an INI-style Internet shortcut: the [InternetShortcut] section with a
                    ' URL key holding the dropped text.
                    Dim oSw As New IO.StreamWriter(sFname)
                    oSw.WriteLine("[InternetShortcut]")
                    oSw.WriteLine("URL=" & sFileContents)
                    oSw.Close()
                    WriteStatus(LOCAL.Text("SESFILES_ADDING_DONE", "Adding files done"), False)

                Catch ex As Exception
                    ' Any exception on the shortcut path, from reading the drop data to writing
                    ' the file, ends in the generic not-accepted status and is not logged.
                    WriteStatus(LOCAL.Text("HW_STATUS_NOTACCEPTEDFILE", "Dropped item was not an acceptable file!"), True, True)
                End Try
            Else '// Current selected item (dragged item) is not acceptable.
                ' Drops with neither file paths nor a file group descriptor are rejected.
                WriteStatus(LOCAL.Text("HW_STATUS_NOTACCEPTEDFILE", "Dropped item was not an acceptable file!"), True, True)
            End If
        End If

    End Sub

#End Region
End Class
