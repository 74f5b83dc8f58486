' Lets the teacher hand out files to a chosen target (all students, one session or one accepted
' user) and switch on collection of returned homework into a folder. FillCombo fills cboReceiver
' and TargetObjects together, so a combo index maps back to its target through GetCurrentTarget.
' Every handout change goes through HandoutFileToSTM, which turns the target into its STM object
' and calls MySTM.Statemanager; lstFiles is then rebuilt from the target's handout list by
' UpdateHandoutFilesList. Collection runs from btnCollect through VerifyCollectionPath, folder
' creation and EnableCollection, which publishes a "Homework" property that
' UpdateCollectButtonState later reads back. Return progress comes in on another thread through
' StudentCollectingStatusChanged, which moves itself to the UI thread before touching
' lstFileReturn.
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices
Imports STM.Objects

Public Class frmHomeWorkView
#Region " Private Class Members "
    ''' <summary>
    ''' Set to True only as the last step of Load; the size, combo and checkbox handlers test it so
    ''' they do nothing while Load is still placing controls and filling the combo.
    ''' </summary>
    Private m_bFormLoaded As Boolean

#End Region
#Region ""
    ''' <summary>
    ''' Maps the combo index, as a string ("0", "1", ...), to its target object. FillCombo clears
    ''' and rebuilds it together with cboReceiver, so keys always equal the current combo indices,
    ''' and key "0" is always MySTM.Classroom.
    ''' </summary>
    Private TargetObjects As New SortedList()
    ''' <summary>
    ''' Base folder for collection. UpdateTargetPathText sets it to the collection root with a
    ''' trailing separator, and ChangeCollectionPath uses it as the start folder of the browse
    ''' dialog and then overwrites it with the chosen folder or share name.
    ''' </summary>
    Private m_sRootPath As String = ""
    ''' <summary>
    ''' Appended to "Homework" to form a second property key; it holds the local folder when
    ''' collection goes through a share created by MySTM rather than a UNC path.
    ''' </summary>
    Private m_sLocalPath As String = "/local_path"
    ''' <summary>
    ''' True only while DoDragDrop runs in lstFiles_ItemDrag; DragEnter then refuses file drops, so
    ''' items dragged out of the list cannot be dropped back onto it.
    ''' </summary>
    Private m_bItemDragging As Boolean
    ''' <summary>
    ''' When False, clipboard files, dialog files and collection folders must be on a network path;
    ''' nothing in this class sets it to anything but True.
    ''' </summary>
    Private m_bAcceptLocalFolder As Boolean = True
    ''' <summary>
    ''' The command buttons are created here and placed into their group boxes in Load; WithEvents
    ''' lets the ButtonMouseClick handlers below attach to them.
    ''' </summary>
    Private WithEvents btnAddFile As New CmdButton.CmdButton
    Private WithEvents btnRemoveFile As New CmdButton.CmdButton
    Private WithEvents btnRemoveAll As New CmdButton.CmdButton
    Private WithEvents btnBrowse As New CmdButton.CmdButton
    Private WithEvents btnCollect As New CmdButton.CmdButton
    Private WithEvents btnClose As New CmdButton.CmdButton
    Private WithEvents btnPreview As New CmdButton.CmdButton
    ''' <summary>
    ''' Read once when the form object is built and used in Load for the caption panel, which the
    ''' bottom panel copies.
    ''' </summary>
    Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor()
#End Region

#Region " Public Methods and Properties "
    ''' <summary>
    ''' Reapplies every visible text in the current language and moves controls whose position
    ''' depends on text width, so it must run after Load has placed them; Load calls it once itself.
    ''' Each LOCAL.Text call passes a key and the English text written next to it.
    ''' </summary>
    Public Sub CultureChanged()

        Me.Text = LOCAL.Text("HW_TITLE", "Homework")

        lblCaption.Text = LOCAL.Text("HW_CAPTION", "Handout and collection of files")
        lblTarget.Text = LOCAL.Text("HW_TARGET", "Target:")
        ' The label width changes with the language, so the combo is moved to sit 5 px right of
        ' it.
        cboReceiver.Left = lblTarget.Left + lblTarget.Width + 5

        'cms
        mnuRemove.Text = LOCAL.Text("HW_MNU_REMOVE", "Remove")
        mnuPreview.Text = LOCAL.Text("HW_MNU_PREVIEW", "Preview")

        'handout
        gbHandOut.Text = LOCAL.Text("HW_HANDOUT_FILES", "Handout files")

        btnAddFile.ButtonToolTip = LOCAL.Text("HW_BTN_ADD", "Add handout files to target students")
        btnRemoveFile.ButtonToolTip = LOCAL.Text("HW_BTN_REMOVE", "Remove selected files from target students")
        btnRemoveAll.ButtonToolTip = LOCAL.Text("HW_BTN_REMOVEALL", "Remove all handout files from target students")
        btnPreview.ButtonToolTip = LOCAL.Text("SESFILES_TTIP_PREVIEW", "Open selected files to myself")

        Dim sShowPathCaption As String = LOCAL.Text("HW_CHK_SHOWPATH", "Show files with path")
        ' The checkbox is sized from the measured caption plus 20 px and then right-aligned 15 px
        ' inside the right edge of lstFiles.
        chkShowPath.Width = GetTextLength(sShowPathCaption) + 20
        chkShowPath.Left = lstFiles.Left + lstFiles.Width - chkShowPath.Width - 15
        chkShowPath.Text = sShowPathCaption
        lstFiles.Columns(0).Text = LOCAL.Text("SESFILES_LSTCOL_NAME", "Name")
        lstFiles.Columns(1).Text = LOCAL.Text("SESFILES_LSTCOL_SIZE", "Size")
        lstFiles.Columns(2).Text = LOCAL.Text("SESFILES_LSTCOL_TYPE", "Type")
        lstFiles.Columns(3).Text = LOCAL.Text("SESFILES_LSTCOL_DATE", "Date Modified")

        'collect
        gbHomeWork.Text = LOCAL.Text("HW_COLLECT_FILES", "Collect files")

        lblHomeWorkCaption.Text = LOCAL.Text("HW_COLL_FOLDER", "Specified location for the files to be collected to")
        btnBrowse.ButtonText = LOCAL.Text("HW_BTN_BROWSE", "Browse")

        ' The collect button's caption follows its toggle state, so a language change while
        ' collection is on still shows the disable text.
        If btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsDown Then
            btnCollect.ButtonText = LOCAL.Text("HW_BTN_COLL_DISABLE", "Disable returning")
        Else
            btnCollect.ButtonText = LOCAL.Text("HW_BTN_COLL_ALLOW", "Allow returning")
        End If

        btnCollect.ButtonToolTip = LOCAL.Text("HW_TTIP_COLL", "Enables/disables the function for homework returning")
        chkOpenFolder.Text = LOCAL.Text("HW_CHK_OPENFOLDER", "Open folder when enabled")
        chkViewReturnStatus.Text = LOCAL.Text("HW_CHK_VIEWSTATUS", "View file returning status")
        lnkOpenFolder.Text = LOCAL.Text("HW_LNK_OPENFOLDER", "Open folder now")


        ' Right-aligns the link with the path text box, on the row of the browse button and 3 px
        ' lower.
        lnkOpenFolder.Location = New Point(txtCollectionPath.Left + txtCollectionPath.Width - lnkOpenFolder.Width, btnBrowse.Top + 3)

        'return status
        lblFileReturnCaption.Text = LOCAL.Text("HW_RETURN_CAPTION", "File returning status")
        lstFileReturn.Columns(0).Text = LOCAL.Text("SESFILES_LSTCOL_NAME", "Name")
        ColumnHeader2.Text = LOCAL.Text("HW_LSTCOL_STATUS", "Status")
        'buttons
        btnClose.ButtonText = LOCAL.Text("HW_BTN_CLOSE", "Close")

        mnuAdd.Text = LOCAL.Text("SES_BTN_ADD", "Add")
        mnuCopyToClipboard.Text = LOCAL.Text("SESFILES_BTN_COPY", "Copy")
        mnuPasteFromClipboard.Text = LOCAL.Text("SESFILES_MENU_PASTE", "Paste")

    End Sub
    ''' <summary>
    ''' FillCombo must run first because it rebuilds TargetObjects and selects the entry for
    ''' APPMODEL.HomeWorkTarget; the list and collect button are then refreshed for the passed
    ''' target.
    ''' </summary>
    Public Sub UpdateTarget(ByVal oTarget As Object)
        FillCombo()
        UpdateHandoutFilesList(oTarget)
        'verify collection path
        UpdateCollectButtonState(oTarget)
        txtCollectionPath.Focus()
    End Sub
    ''' <summary>
    ''' Refreshes the list only when the changed target is the one now selected; the test compares
    ''' object references.
    ''' </summary>
    Public Sub HandOutFilesChanged(ByVal oTarget As Object)
        If GetCurrentTarget() Is oTarget Then
            UpdateHandoutFilesList(oTarget)
        End If
    End Sub
#End Region
#Region " Private Methods and Properties "

    ''' <summary>
    ''' Adds handout files from a drag-drop or paste. A FileDrop list of paths is handed out file by
    ''' file; otherwise a browser-style drag carrying FileGroupDescriptor and a URL string is turned
    ''' into a .url shortcut file in the session files folder and that file is handed out.
    ''' </summary>
    Private Sub AddFilesFromClipboard(ByVal oData As Object)

        Dim oDataObject As DataObject = CType(oData, DataObject)
        'Create new item from clipboard files
        If oDataObject.GetDataPresent(DataFormats.FileDrop) Then
            Dim sFilesSelected() As String = CType(oDataObject.GetData(DataFormats.FileDrop), String())
            Dim iFileCount As Integer
            For iFileCount = 0 To sFilesSelected.Length - 1
                Dim fi As New FileInfo(sFilesSelected(iFileCount))
                'this cannot handle folders....
                If fi.Exists OrElse IO.Directory.Exists(fi.FullName) Then
                    If (IO.File.GetAttributes(fi.FullName) And FileAttributes.Directory).Equals(FileAttributes.Directory) Then
                        WriteStatus(LOCAL.Text("SESFILES_FOLDERCOPY_DISCARDED", "Copying folder is not supported!"), True, True)
                        Exit Sub
                    End If
                    ' The duplicate test matches the text shown in the list, so with paths hidden
                    ' a different file with the same name also counts as already present and is
                    ' reported, not handed out.
                    If IsFileInList(fi) Then
                        WriteStatus(LOCAL.Text("HW_STATUS_FILE_EXISTS", "List contains already a file:") & " " & fi.FullName, True, True)
                    Else
                        ' Local files are handed out only while local folders are accepted;
                        ' otherwise a message explains why and the remaining dropped files are
                        ' skipped.
                        If m_bAcceptLocalFolder Then
                            HandoutFileToSTM(GetCurrentTarget(), fi.FullName, True)
                        Else
                            MessageBox.Show(LOCAL.Text("ACT_DLG_FOLDER_ERR", "Selected file cannot be accepted, because students does not have access to the selected file's folder.") & " " & LOCAL.Text("ACT_DLG_SELECTFROM_SERVER", "Please select file from shared network folder.") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("ACT_DLG_FOLDER", "Folder: ") & " " & fi.Directory.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                            Exit Sub
                        End If
                    End If

                Else
                    WriteStatus(LOCAL.Text("HW_STATUS_FILE_NOTEXISTS", "File does not exist:") & " " & fi.FullName, True, True)
                End If
            Next
        Else
            ' The shortcut file for dropped web content is written under the session files folder,
            ' so nothing can be added when that folder is not set.
            If APPMODEL.SessionFilesPath.Length = 0 Then
                WriteStatus(LOCAL.Text("HW_STATUS_SESDIR_NOTSET", "File cannot be added, because session files folder has not been set."), True, True)
                Exit Sub
            End If 'no files on clipboard
            'internet file?

            If Not oDataObject.GetDataPresent("FileGroupDescriptor") Then
                WriteStatus(LOCAL.Text("HW_STATUS_NOTACCEPTEDFILE", "Dropped item was not an acceptable file!"), True, True)
            Else
                Try
                    ' The URL itself must be present as string data; without it no shortcut can be
                    ' written.
                    If Not oDataObject.GetDataPresent(GetType(String)) Then
                        WriteStatus(LOCAL.Text("HW_STATUS_NOTACCEPTEDFILE", "Dropped item was not an acceptable file!"), True, True)
                        Exit Sub
                    End If

                    Dim sFileURL As String = CType(oDataObject.GetData(GetType(String)), String)

                    Dim memStream As MemoryStream = CType(oDataObject.GetData("FileGroupDescriptor"), MemoryStream)
                    Dim FileGroupDescriptorData(memStream.Length) As Byte
                    memStream.Read(FileGroupDescriptorData, 0, FileGroupDescriptorData.Length)
                    memStream.Close()

                    ' PtrToStructure reads from a pointer, so the bytes are copied into unmanaged
                    ' memory first; the Finally frees that memory whether or not marshalling
                    ' throws.
                    Dim pFileGroupDescriptor As IntPtr = Marshal.AllocHGlobal(FileGroupDescriptorData.Length)
                    Dim oFileGroupDescriptor As Object = New Object
                    Try
                        'Explorer return FileGroupDescriptor data with a 4bytes header, 
                        'need to skip it when copy to FileGroupDescriptor structure
                        Marshal.Copy(FileGroupDescriptorData, 4, pFileGroupDescriptor, FileGroupDescriptorData.Length - 4)
                        ' Only one descriptor is read, so only the first dropped item's name is
                        ' used for the shortcut.
                        oFileGroupDescriptor = Marshal.PtrToStructure(pFileGroupDescriptor, GetType(NativeMethods.FILEDESCRIPTORA))
                    Finally
                        Marshal.FreeHGlobal(pFileGroupDescriptor)
                    End Try

                    ' If marshalling gave Nothing, an empty structure is used so the code below
                    ' still has a value to read.
                    Dim fgdescr As NativeMethods.FILEDESCRIPTORA = If(oFileGroupDescriptor Is Nothing, New NativeMethods.FILEDESCRIPTORA(), CType(oFileGroupDescriptor, NativeMethods.FILEDESCRIPTORA))
                    Dim sFileName As String = fgdescr.cFileName
                    Dim sFilePathName As String
                    Dim sExtension As String = ""
                    Dim sTemopraryFolder As String
                    ' Shortcut files collect in a "Handout files" subfolder, created on first use.
                    sTemopraryFolder = APPMODEL.SessionFilesPath & IO.Path.DirectorySeparatorChar & "Handout files"
                    Dim di As New IO.DirectoryInfo(sTemopraryFolder)
                    If Not di.Exists Then
                        di.Create()
                    End If
                    ' Appends ".url" unless the name already ends with it, compared without case:
                    ' "Page" becomes "Page.url", "Link.URL" stays as is. A name shorter than four
                    ' characters makes Substring throw, which the Catch below reports as a not
                    ' acceptable item.
                    If Not sFileName.Substring(sFileName.Length - 4, 4).ToUpperInvariant.Equals(".url".ToUpperInvariant) Then
                        sExtension = ".url"
                    End If
                    sFileName = sFileName & sExtension
                    sFilePathName = di.FullName & IO.Path.DirectorySeparatorChar & sFileName

                    Dim fi As New FileInfo(sFilePathName)
                    ' The list is checked before writing, so a shortcut already handed out is not
                    ' written or sent a second time.
                    If IsFileInList(fi) Then
                        WriteStatus(LOCAL.Text("HW_STATUS_FILE_EXISTS", "List contains already a file:") & " " & fi.Name, True, True)
                        Exit Sub
                    End If
                    ' Writes the two-line internet shortcut format; StreamWriter replaces any file
                    ' of the same name already on disk.
                    Dim sw As New StreamWriter(sFilePathName)
                    sw.WriteLine("[InternetShortcut]")
                    sw.WriteLine("URL=" & sFileURL)
                    sw.Close()
                    HandoutFileToSTM(GetCurrentTarget(), fi.FullName, True)
                Catch ex As Exception
                    WriteStatus(LOCAL.Text("HW_STATUS_NOTACCEPTEDFILE", "Dropped item was not an acceptable file!"), True, True)
                    APPMODEL.OwnExceptionHandling = True
                    LogException(ex)
                End Try
            End If
        End If 'no file

    End Sub
    ''' <summary>
    ''' Opens the folder chooser at m_sRootPath, or at the MyComputer special folder when no root is
    ''' known. On success the returned share name, or the chosen folder when the share name is
    ''' Nothing, becomes both the new root and the path text; on cancel both stay unchanged and
    ''' False is returned.
    ''' </summary>
    Private Function ChangeCollectionPath(ByVal bAcceptLocalPath As Boolean) As Boolean
        Dim sCurrentCollectionFolder As String
        Dim sSharename As String = ""
        If m_sRootPath.Length = 0 Then
            sCurrentCollectionFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)
        Else
            sCurrentCollectionFolder = m_sRootPath
        End If

        If GetCollectionPath(sCurrentCollectionFolder, bAcceptLocalPath, sSharename) Then

            If sSharename Is Nothing Then
                sSharename = sCurrentCollectionFolder
                APPLOG.WriteLine("Collection folder selected:  " & sCurrentCollectionFolder)
            Else
                APPLOG.WriteLine("Collection folder selected:  " & sCurrentCollectionFolder & "  Windows share name: " & sSharename)
            End If
            m_sRootPath = sSharename
            txtCollectionPath.Text = sSharename

            Return True
        Else
            APPLOG.WriteLine("Selecting collection folder canceled")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only Yes confirms; No, Cancel and closing the box all count as cancel and leave a status
    ''' message that clears itself.
    ''' </summary>
    Private Function ConfirmFileRemove(ByVal sInfoText As String) As Boolean
        If MessageBox.Show(sInfoText, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) <> DialogResult.Yes Then
            WriteStatus(LOCAL.Text("SESFILES_REMOVING_CANCELED", "Removing files canceled"), False, True)
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Puts the full paths of the selected items into the data object as a FileDrop list. A Tag
    ''' holds a FileInfo for an existing file or the path String for a missing one, as set by
    ''' UpdateHandoutFilesList; with no selection the object is left empty.
    ''' </summary>
    Private Sub CopySelectedFilesToClipboard(ByRef oDataObject As DataObject)

        Dim iItemCount As Integer = 0
        Dim li As ListViewItem
        If lstFiles.SelectedItems.Count > 0 Then
            Dim sFilesSelected(lstFiles.SelectedItems.Count - 1) As String
            For Each li In lstFiles.SelectedItems

                ' The runtime type of the Tag is compared with that of a String literal, which is
                ' how a missing-file entry is told apart from a FileInfo.
                If li.Tag.GetType Is "s".GetType Then
                    sFilesSelected(iItemCount) = CType(li.Tag, String)
                Else
                    Dim fi As FileInfo = CType(li.Tag, FileInfo)
                    sFilesSelected(iItemCount) = fi.FullName
                End If
                iItemCount = iItemCount + 1
            Next
            oDataObject.SetData(DataFormats.FileDrop, True, sFilesSelected)

        End If 'count>0

    End Sub
    ''' <summary>
    ''' Gives every accepted user in every session a UniqueName that no other accepted user shares,
    ''' ignoring case, because lstFileReturn rows are matched by that name. The first holder keeps
    ''' the plain name; later ones get the lowest free suffix: "Anna", "ANNA", "anna" become "Anna",
    ''' "ANNA_1", "anna_2". A later real user named "Anna_1" then finds ANNA_1 taken and becomes
    ''' "Anna_1_1".
    ''' </summary>
    Private Sub SetUniqueStudentNames()
        Dim se As clsSession
        Dim us As clsUser
        Dim sortedUsernames As New SortedList()
        Dim bLoop As Boolean
        Dim iCount As Integer

        For Each se In APPMODEL.Sessions.Values
            For Each us In se.Users.Values
                ' Users who are not accepted keep whatever UniqueName they already had.
                If us.Accepted Then 'only accepted users collect files
                    If sortedUsernames.ContainsKey(us.Name.ToUpperInvariant) Then
                        bLoop = False
                        iCount = 1
                        While Not bLoop
                            If sortedUsernames.ContainsKey(us.Name.ToUpperInvariant & "_" & iCount.ToString) Then
                                iCount = iCount + 1
                            Else
                                bLoop = True
                            End If
                        End While
                        us.UniqueName = us.Name & "_" & iCount.ToString
                        sortedUsernames.Add(us.UniqueName.ToUpperInvariant, us)
                    Else
                        us.UniqueName = us.Name
                        sortedUsernames.Add(us.UniqueName.ToUpperInvariant, us)
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Turns homework returning on or off for the selected target. The target becomes its STM
    ''' object plus a share owner name, for example "Share_HomeworkCollect_B" for a session labelled
    ''' B or "Share_HomeworkCollect_7" for user ID 7, and MySTM is told how many students will
    ''' return files. A UNC path is published as is; any other path is shared through MySTM under
    ''' the owner name, and on enable the local folder is stored under the second key.
    ''' </summary>
    Private Sub EnableCollection(ByVal bEnable As Boolean)
        Dim oTarget As Object
        Dim oSTMObject As Object = Nothing
        Dim sShareOwner As String = "Share_HomeworkCollect"
        Dim sCollectionPath As String
        Dim pb As PropertyBag
        Dim sFolder As String

        ' Names are refreshed before each change so rows added by StudentCollectingStatusChanged
        ' match the current set of accepted users.
        SetUniqueStudentNames()
        'resolve targer stm object

        If TargetObjects.ContainsKey(cboReceiver.SelectedIndex.ToString) Then
            oTarget = TargetObjects(cboReceiver.SelectedIndex.ToString)
            If Not oTarget Is Nothing Then
                ' The runtime types of APPMODEL.ActiveSession and MYWORKSTATION serve as the
                ' session and user types; a match on MYWORKSTATION's type is then cast to clsUser.
                If oTarget.GetType Is APPMODEL.ActiveSession.GetType Then
                    Dim s As clsSession = CType(oTarget, clsSession)
                    oSTMObject = s.STMSession
                    sShareOwner &= "_" & s.Label
                    MySTM.NumberOfCollectingStudents = s.Controller.GetAcceptedUsersCount
                End If
                If oSTMObject Is Nothing AndAlso oTarget.GetType Is MYWORKSTATION.GetType Then
                    Dim us As clsUser = CType(oTarget, clsUser)
                    oSTMObject = us.STMUser
                    sShareOwner &= "_" & us.ID.ToString
                    MySTM.NumberOfCollectingStudents = 1
                End If
                ' Neither session nor user means the classroom entry, so the classroom is used
                ' directly and every accepted user is counted.
                If oSTMObject Is Nothing Then
                    oSTMObject = oTarget
                    MySTM.NumberOfCollectingStudents = APPMODEL.Controller.GetAcceptedUsers.Count
                End If

                'check path
                sCollectionPath = txtCollectionPath.Text.Trim
                pb = New PropertyBag
                'collect from remote PC?
                If sCollectionPath.StartsWith("\\") Then
                    pb.SetProperty("Homework", sCollectionPath)
                    sFolder = sCollectionPath
                Else
                    'Otherwise just ask STM to share the folder as needed
                    MySTM.ShareHomeworkCollectionFolder(bEnable, sCollectionPath, oSTMObject, sShareOwner)
                    pb.SetProperty("Homework", sShareOwner)
                    If bEnable Then
                        pb.SetProperty("Homework" & m_sLocalPath, txtCollectionPath.Text.Trim)
                    End If
                    sFolder = sShareOwner
                End If

                ' Both inheritance flags are set, as in the remove-all handout bag, so sessions
                ' take over the classroom's setting.
                pb.Inherit = True
                pb.SessionsInherit = True     ' Sessions inherit the Classroom's properties.
                If bEnable Then
                    WriteStatus(LOCAL.Text("HW_STATUS_COLLECTING", "Collecting student homework..."), False, False)                  ' Ensure the modified setting is broadcast properly.
                    APPLOG.WriteLine("<- Homework collect enable   Target: " & cboReceiver.Text & "  Folder: " & sFolder)
                    ' Clearing before setting means a previous Homework value for this object is
                    ' replaced rather than left beside the new one.
                    MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, oSTMObject, pb)
                    MySTM.Statemanager.CommonOperations.SetState(MySTM.Classroom, oSTMObject, pb)
                Else
                    WriteStatus(LOCAL.Text("HW_STATUS_COLL_ENDED", "Collecting student homework ended"), False, True)
                    APPLOG.WriteLine("<- Homework collect disable  Target: " & cboReceiver.Text)                  ' Ensure the modified setting is broadcast properly.
                    MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, oSTMObject, pb)
                End If
                ' The status panel is shown only when enabling with the checkbox ticked; the list
                ' is emptied either way so each run starts with no rows.
                pnlFileReturn.Visible = bEnable And chkViewReturnStatus.Checked
                lstFileReturn.Items.Clear()
            End If 'oTarget Is Nothing
        End If 'has targetitem
    End Sub

    ''' <summary>
    ''' Fills cboReceiver and TargetObjects in step: index 0 is all students (the classroom), then
    ''' one entry per session, then one per accepted user. With two sessions and two accepted users
    ''' the indices are 0, then 1 and 2, then 3 and 4. The entry matching APPMODEL.HomeWorkTarget is
    ''' selected; if none matches, index 0 is.
    ''' </summary>
    Private Sub FillCombo()
        Dim s As clsSession
        Dim us As clsUser
        Dim iTargetSelectedIndex As Integer = -1  'send dialog reserves index 0 for question
        Dim i As Integer
        Dim sTargetID As String = "-1"
        Dim iTargetID As Integer
        cboReceiver.Items.Clear()

        cboReceiver.Items.Add(LOCAL.Text("HW_TARGET_ALL", "All students"))
        TargetObjects.Clear()
        TargetObjects.Add(i.ToString, MySTM.Classroom)
        ' Classroom equality goes through IItem.Equals; a match selects the "All students" entry
        ' just added.
        If CType(MySTM.Classroom, IItem).Equals(APPMODEL.HomeWorkTarget) Then
            iTargetSelectedIndex = cboReceiver.Items.Count - 1
        End If
        'This is the last send target -> suggest it
        If APPMODEL.HomeWorkTarget.GetType Is APPMODEL.ActiveSession.GetType Then
            s = CType(APPMODEL.HomeWorkTarget, clsSession)
            sTargetID = s.ID
        End If
        If APPMODEL.HomeWorkTarget.GetType Is MYWORKSTATION.GetType Then
            us = CType(APPMODEL.HomeWorkTarget, clsUser)
            iTargetID = us.ID
            sTargetID = iTargetID.ToString
        End If

        For Each s In APPMODEL.Sessions.Values
            i += 1
            cboReceiver.Items.Add(LOCAL.Text("MSGS_CBO_SES", "Session") & " " & s.Label)
            TargetObjects.Add(i.ToString, s)
            'verify if this is current target
            If iTargetSelectedIndex = -1 Then
                If s.ID.Equals(sTargetID) Then
                    iTargetSelectedIndex = cboReceiver.Items.Count - 1
                End If
            End If
        Next
        For Each us In APPMODEL.UsersList.Values
            If us.Accepted Then
                i += 1
                cboReceiver.Items.Add(us.Name)
                TargetObjects.Add(i.ToString, us)
                If iTargetSelectedIndex = -1 Then
                    iTargetID = us.ID
                    If iTargetID.ToString.Equals(sTargetID) Then
                        iTargetSelectedIndex = cboReceiver.Items.Count - 1
                    End If
                End If
            End If
        Next
        ' Setting SelectedIndex raises SelectedIndexChanged, which refreshes the list only once
        ' the form has loaded.
        If iTargetSelectedIndex = -1 Then
            cboReceiver.SelectedIndex = 0
        Else
            cboReceiver.SelectedIndex = iTargetSelectedIndex
        End If

    End Sub
    ''' <summary>
    ''' Gets target object according to comboitem selected
    ''' </summary>
    ''' <returns>If no target is selected, returns null.</returns>
    Private Function GetCurrentTarget() As Object
        ' Returns Nothing when the combo has no selection, because key "-1" is never in
        ' TargetObjects.
        Dim oTarget As Object = Nothing
        'convert to string because otherwise unique name is not found
        If TargetObjects.ContainsKey(cboReceiver.SelectedIndex.ToString) Then
            oTarget = TargetObjects(cboReceiver.SelectedIndex.ToString)
        End If
        Return oTarget
    End Function
    ''' <summary>
    ''' Turns the current time in the current culture into text usable as a folder name: date and
    ''' time separators become "-" and spaces "_", so a value shaped like d/m/y h:mm:ss becomes
    ''' d-m-y_h-mm-ss.
    ''' </summary>
    Public Shared Function GetTimeStamp() As String
        Return Now.ToString.Replace(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator, "-").Replace(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator, "-").Replace(" ", "_")
    End Function
    ''' <summary>
    ''' Shorthand for the overload below with bRemoveAll False; callers in this class ignore the
    ''' Boolean result.
    ''' </summary>
    Private Function HandoutFileToSTM(ByVal oTarget As Object, ByVal sFileFullname As String, ByVal bAdd As Boolean) As Boolean
        HandoutFileToSTM(oTarget, sFileFullname, bAdd, False)
    End Function
    ''' <summary>
    ''' Resolves the target to its STM object the same way EnableCollection does, then either hands
    ''' out one file, removes one file, or clears every handout of that target. A Nothing target,
    ''' such as when no combo entry is selected, returns at once with nothing sent or logged.
    ''' </summary>
    Private Function HandoutFileToSTM(ByVal oTarget As Object, ByVal sFileFullname As String, ByVal bAdd As Boolean, ByVal bRemoveAll As Boolean) As Boolean
        If oTarget Is Nothing Then Return False
        Dim oSTMObject As Object = Nothing
        If oTarget.GetType Is APPMODEL.ActiveSession.GetType Then
            oSTMObject = CType(oTarget, clsSession).STMSession
        End If
        If oSTMObject Is Nothing AndAlso oTarget.GetType Is MYWORKSTATION.GetType Then
            oSTMObject = (CType(oTarget, clsUser)).STMUser
        End If
        If oSTMObject Is Nothing Then
            oSTMObject = oTarget
        End If

        If bAdd Then
            APPLOG.WriteLine("<- Handout             SET   Target: " & cboReceiver.Text & "  File: " & sFileFullname)
            MySTM.Statemanager.WorkstationOperations.Handout(MySTM.Classroom, oSTMObject, sFileFullname)
            WriteStatus(LOCAL.Text("HW_HANDOUT_FILES_ADDED", "Handout files added"), False, True)
        Else
            ' Remove-all ignores sFileFullname; btnRemoveAll passes Nothing for it.
            If bRemoveAll Then
                APPLOG.WriteLine("<- Handout      DELETE ALL   Target: " & cboReceiver.Text)
                Dim pb As New PropertyBag
                ' The bag names the handouts path property with no value and is passed to
                ' RemoveState with the same inheritance flags as the collection bag.
                pb.SetProperty(STM.Names.Workstation.Handouts._Path, Nothing)
                pb.Inherit = True
                pb.SessionsInherit = True     ' Sessions inherit the Classroom's properties.

                MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, oSTMObject, pb)
                WriteStatus(LOCAL.Text("HW_HANDOUT_FILES_REMOVED_ALL", "All handout files removed"), False, True)
            Else
                APPLOG.WriteLine("<- Handout          DELETE   Target: " & cboReceiver.Text & "  File: " & sFileFullname)
                MySTM.Statemanager.WorkstationOperations.RemoveHandout(MySTM.Classroom, oSTMObject, sFileFullname)
                WriteStatus(LOCAL.Text("HW_HANDOUT_FILES_REMOVED", "Handout files removed"), False, True)
            End If
        End If 'bAdd

    End Function
    ''' <summary>
    ''' Compares the file with the displayed text of each row, so the result depends on chkShowPath:
    ''' full path when paths are shown, file name only otherwise. String.Equals here is case
    ''' sensitive.
    ''' </summary>
    Private Function IsFileInList(ByVal fi As IO.FileInfo) As Boolean
        Dim iFileCount As Integer

        For iFileCount = 0 To lstFiles.Items.Count - 1
            If chkShowPath.Checked Then
                If lstFiles.Items.Item(iFileCount).Text.Equals(fi.FullName) Then
                    Return True
                End If
            Else
                If lstFiles.Items.Item(iFileCount).Text.Equals(fi.Name) Then
                    Return True
                End If
            End If

        Next
        Return False
    End Function
    ''' <summary>
    ''' Opens the file with the program the shell associates with it. Only Win32Exception, raised
    ''' for example when nothing can open the file, is caught and shown; it returns False in that
    ''' case.
    ''' </summary>
    Private Function OpenFile(ByVal fi As IO.FileInfo) As Boolean
        Try
            APPLOG.WriteLine(Logger.MessageLevel.Detailed, "Opening file: " & fi.FullName)
            System.Diagnostics.Process.Start(fi.FullName)
            WriteStatus(LOCAL.Text("HW_STATUS_FILE_OPENED", "File opened"), False, True)
            Return True
        Catch exWin32 As System.ComponentModel.Win32Exception
            APPLOG.WriteLine(Logger.MessageLevel.Detailed, "Opening file failed. File: " & fi.FullName)
            APPMODEL.OwnExceptionHandling = True
            LogException(exWin32)
            MessageBox.Show(LOCAL.Text("SESFILES_OPEN_FILE_FAILED", "Opening file failed.") & ControlChars.NewLine & exWin32.Message & ControlChars.NewLine & ControlChars.NewLine & fi.Name, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Opens the collection folder in the shell. An empty path only shows a warning; a missing
    ''' folder is created if the user answers Yes. Exceptions from the listed kinds are logged, and
    ''' the one message collected in sErrMsg is shown after the Try.
    ''' </summary>
    Private Sub OpenCollectFolder()
        Dim sErrMsg As String = ""
        Try
            If txtCollectionPath.Text.Trim.Length = 0 Then
                APPLOG.WriteLine("Opening collection folder, but path was NOT defined -> Info to user")
                MessageBox.Show(LOCAL.Text("FILECOL_DLG_SET_FOLDER", "Set collection path first."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Else
                Dim di As New DirectoryInfo(txtCollectionPath.Text)

                If Not di.Exists Then
                    ' Any answer but Yes returns without creating or opening anything and without
                    ' an error message.
                    If MessageBox.Show(LOCAL.Text("FILECOL_DLG_NO_FOLDER_1", "Folder does not exist.") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("FILECOL_DLG_NO_FOLDER_2", "Would you like to create it now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) <> DialogResult.Yes Then
                        Return
                    End If
                    di.Create()
                End If ' Path does not exist
                System.Diagnostics.Process.Start(txtCollectionPath.Text)
            End If ' Path exists
        Catch uaEx As System.UnauthorizedAccessException
            sErrMsg = uaEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(uaEx)
        Catch ioEx As System.IO.IOException
            sErrMsg = ioEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(ioEx)
        Catch nsEx As System.NotSupportedException
            sErrMsg = nsEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(nsEx)
        Catch ioEx As System.InvalidOperationException
            sErrMsg = ioEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(ioEx)
        Catch winEx As System.ComponentModel.Win32Exception
            sErrMsg = winEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(winEx)
        End Try
        If sErrMsg.Length > 0 Then
            MessageBox.Show(LOCAL.Text("FILECOL_DLG_OPEN_FOLDER_ERR", "Opening folder failed") & ControlChars.NewLine & ControlChars.NewLine & sErrMsg, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End If
    End Sub
    ''' <summary>
    ''' Walks all items and acts on the selected ones: an existing file is opened, while a missing
    ''' one (String tag) asks, item by item, whether to remove it from the handouts. Removing does
    ''' not touch lstFiles here; the list changes when UpdateHandoutFilesList runs again, for
    ''' example through HandOutFilesChanged.
    ''' </summary>
    Private Sub PreviewSelectedFiles()
        If lstFiles.SelectedItems.Count = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), True, True)
            Exit Sub
        End If
        Dim li As ListViewItem
        For Each li In lstFiles.Items
            If li.Selected Then
                If li.Tag.GetType Is "s".GetType Then
                    Dim sInfoText As String = LOCAL.Text("HW_DLG_NOFILE", "File does not exist. Would you like to remove it from the list?")
                    If ConfirmFileRemove(sInfoText) Then
                        HandoutFileToSTM(GetCurrentTarget(), CType(li.Tag, String), False)
                    End If
                Else
                    Dim fi As FileInfo = CType(li.Tag, FileInfo)
                    OpenFile(fi)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes every selected handout from the current target without asking; missing files are
    ''' identified by their stored path, existing ones by FileInfo.FullName.
    ''' </summary>
    Private Sub RemoveSelectedHandoutsFromSTM()
        Dim li As ListViewItem
        For Each li In lstFiles.Items
            If li.Selected Then
                If li.Tag.GetType Is "s".GetType Then
                    HandoutFileToSTM(GetCurrentTarget(), CType(li.Tag, String), False)
                Else
                    Dim fi As FileInfo = CType(li.Tag, FileInfo)
                    HandoutFileToSTM(GetCurrentTarget(), fi.FullName, False)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Shows a multi-select open dialog and fills Files with keys "0", "1", ... mapped to FileInfo
    ''' objects, plus the folder of the first file in sSelectedPath. The list should be empty on
    ''' entry, since SortedList.Add throws on a key already present. Returns False on Cancel or when
    ''' no file came back.
    ''' </summary>
    Public Shared Function SelectFiles(ByRef Files As SortedList, ByRef sSelectedPath As String, ByVal sCaption As String) As Boolean
        Dim dia As New OpenFileDialog
        Dim i As Integer
        Dim iFiles As Integer
        Dim sSesFilesPath As String = ""
        If APPMODEL.SessionFilesPath.Length > 0 Then
            sSesFilesPath = APPMODEL.SessionFilesPath & IO.Path.DirectorySeparatorChar & TEXT_TUTOR_FOLDER
        End If

        ' With DereferenceLinks off, choosing a shortcut returns the shortcut file itself, not its
        ' target.
        dia.DereferenceLinks = False
        dia.InitialDirectory = sSesFilesPath
        dia.Title = sCaption
        dia.Multiselect = True
        If dia.ShowDialog = DialogResult.Cancel Then
            Return False
        Else
            ' i is still 0 here, so GetLength(0) is the number of selected files.
            iFiles = dia.FileNames.GetLength(i)
            If iFiles = 0 Then Return False
            For i = 0 To iFiles - 1
                Dim fi As New FileInfo(dia.FileNames(i))
                Files.Add(i.ToString, fi)
                If i = 0 Then
                    sSelectedPath = fi.Directory.ToString
                End If
            Next
        End If
        Return True

    End Function
    ''' <summary>
    ''' Lets the user pick files and hands them out to the current target. Files from a UNC path are
    ''' always accepted; local files only while local folders are allowed. Duplicates are reported
    ''' one by one while the rest are still handed out; a refused folder rejects the whole selection
    ''' with one message.
    ''' </summary>
    Private Sub ShowFileSelectionDialog()
        Dim Files As New SortedList
        Dim sSelectedPath As String = ""
        Dim sSelectedUNCPath As String = ""
        Dim bAcceptPath As Boolean
        If Not SelectFiles(Files, sSelectedPath, LOCAL.Text("HW_DLG_SELECT_FILES", "Select handout files")) Then
            Exit Sub
        End If

        If clsAppController.IsUNCPath(sSelectedPath, False, sSelectedUNCPath) Then
            bAcceptPath = True
        Else
            bAcceptPath = m_bAcceptLocalFolder
        End If
        If bAcceptPath Then
            Dim fi As FileInfo
            For Each fi In Files.Values
                If IsFileInList(fi) Then
                    WriteStatus(LOCAL.Text("HW_STATUS_FILE_EXISTS", "List contains already a file:") & " " & fi.FullName, True, True)
                Else
                    HandoutFileToSTM(GetCurrentTarget(), fi.FullName, True)
                End If
            Next
        Else
            MessageBox.Show(LOCAL.Text("ACT_DLG_FOLDER_ERR", "Selected file cannot be accepted, because students does not have access to the selected file's folder.") & " " & LOCAL.Text("ACT_DLG_SELECTFROM_SERVER", "Please select file from shared network folder.") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("ACT_DLG_FOLDER", "Folder: ") & " " & sSelectedPath, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        End If
    End Sub
    ''' <summary>
    ''' Reads the target's Homework property to show whether returning is on. A value starting with
    ''' the share prefix written by EnableCollection is a share name, so the local folder is read
    ''' from the second key instead: a bag of "Share_HomeworkCollect_B" plus a local path of
    ''' "D:\Work\x" shows "D:\Work\x". Any non-Nothing value sets the button down and locks the
    ''' path; otherwise a fresh suggested path is built.
    ''' </summary>
    Private Sub UpdateCollectButtonState(ByVal oTarget As Object)
        Dim bChecked As Boolean
        Dim sCurrentPath As String = ""

        If CType(MySTM.Classroom, IItem).Equals(oTarget) Then
            sCurrentPath = CType(MySTM.GetClassroomProperty("Homework"), String)
            If (Not sCurrentPath Is Nothing) AndAlso sCurrentPath.StartsWith("Share_HomeworkCollect") Then
                sCurrentPath = CType(MySTM.GetClassroomProperty("Homework" & m_sLocalPath), String)
            End If
            bChecked = (Not sCurrentPath Is Nothing)
        Else
            If oTarget.GetType Is APPMODEL.ActiveSession.GetType Then
                Dim s As clsSession = CType(oTarget, clsSession)
                sCurrentPath = CType(s.GetSTMProperty("Homework"), String)
                If Not sCurrentPath Is Nothing AndAlso sCurrentPath.StartsWith("Share_HomeworkCollect") Then
                    sCurrentPath = CType(s.GetSTMProperty("Homework" & m_sLocalPath), String)
                End If
                bChecked = (Not sCurrentPath Is Nothing)
            ElseIf oTarget.GetType Is MYWORKSTATION.GetType Then
                Dim us As clsUser = CType(oTarget, clsUser)
                sCurrentPath = CType(us.GetSTMProperty("Homework"), String)
                If Not sCurrentPath Is Nothing AndAlso sCurrentPath.StartsWith("Share_HomeworkCollect") Then
                    sCurrentPath = CType(us.GetSTMProperty("Homework" & m_sLocalPath), String)
                End If
                bChecked = (Not sCurrentPath Is Nothing)
            End If
        End If

        If bChecked Then ' This set is already broadcast, update the button state accordingly!
            ' Give user the option to disable the setting
            btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsDown
            btnCollect.ButtonText = LOCAL.Text("HW_BTN_COLL_DISABLE", "Disable returning")
            txtCollectionPath.Text = sCurrentPath
        Else
            btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsUp
            btnCollect.ButtonText = LOCAL.Text("HW_BTN_COLL_ALLOW", "Allow returning")
            UpdateTargetPathText()
        End If
        ' While returning is on, the path and browse button stay locked so the published folder
        ' cannot be edited under it.
        txtCollectionPath.Enabled = Not bChecked
        btnBrowse.Enabled = Not bChecked
    End Sub
    ''' <summary>
    ''' Suggests a new collection folder as root + "&lt;title&gt; - &lt;target&gt; -
    ''' &lt;timestamp&gt;" and selects only the part after the root, so typing replaces the folder
    ''' name but keeps the root. With root "C:\Collect" the separator is added, m_sRootPath becomes
    ''' "C:\Collect\" and selection starts at 11. An empty collection root leaves the text blank and
    ''' m_sRootPath unchanged.
    ''' </summary>
    Private Sub UpdateTargetPathText()
        Dim sSubFolder As String
        Dim sFolder As String
        Dim sFullPath As String
        Dim sCollectionPath As String = LOCAL.Text("homeworkWindowTitle")
        ' Falls back to "Homework" when the localized title lookup gives nothing.
        If sCollectionPath Is Nothing Or sCollectionPath Is "" Then
            sCollectionPath = "Homework"
        End If

        sCollectionPath &= " - " & cboReceiver.Text & " - "
        sSubFolder = GetTimeStamp.Trim
        sFolder = APPMODEL.StudentFilesCollectionPath
        If sFolder.Length > 0 Then
            If sFolder.EndsWith(IO.Path.DirectorySeparatorChar) Then
                m_sRootPath = sFolder
                sFullPath = sFolder & sCollectionPath & sSubFolder
            Else
                m_sRootPath = sFolder & IO.Path.DirectorySeparatorChar
                sFullPath = sFolder & IO.Path.DirectorySeparatorChar & sCollectionPath & sSubFolder
            End If
            txtCollectionPath.Text = sFullPath
            txtCollectionPath.Select(m_sRootPath.Length, sFullPath.Length - m_sRootPath.Length)
        Else
            txtCollectionPath.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds lstFiles from the target's handout list, whose keys are display names and values
    ''' full paths. Existing files get size, type and date columns and a FileInfo tag; missing ones
    ''' are grey with only the path String as tag, and that tag type is what the preview, remove and
    ''' copy methods test. An unknown target leaves the list empty.
    ''' </summary>
    Private Sub UpdateHandoutFilesList(ByVal oTarget As Object)
        Dim slHandoutFiles As New SortedList()
        Dim i As Integer
        Dim li As ListViewItem
        Dim sPath As String
        Dim fi As FileInfo
        Dim dDecFileSize As Decimal
        'get current target's handout files
        If CType(MySTM.Classroom, IItem).Equals(oTarget) Then
            slHandoutFiles = MySTM.GetHandoutFiles
        ElseIf oTarget.GetType Is APPMODEL.ActiveSession.GetType Then
            Dim s As clsSession = CType(oTarget, clsSession)
            slHandoutFiles = s.GetHandoutFiles
        ElseIf oTarget.GetType Is MYWORKSTATION.GetType Then
            Dim us As clsUser = CType(oTarget, clsUser)
            slHandoutFiles = us.GetHandoutFiles
        Else
            APPLOG.WriteLine("Unknown target. Handout list not updated")
        End If

        With lstFiles
            .Items.Clear()
            For i = 0 To slHandoutFiles.Count - 1
                sPath = CType(slHandoutFiles.GetByIndex(i), String)
                fi = New FileInfo(sPath)
                li = New ListViewItem()
                If chkShowPath.Checked Then
                    li.Text = sPath
                Else
                    li.Text = CType(slHandoutFiles.GetKey(i), String)
                End If

                If fi.Exists Then
                    ' Size in kB rounded with Decimal.Round, which rounds halves to even: 1536
                    ' bytes gives 1.5 and shows "2 kB", 2560 gives 2.5 and shows "2 kB". Anything
                    ' under half a kB rounds to 0 and is shown as "1 kB"; the text is padded to 12
                    ' characters for the right-aligned column.
                    dDecFileSize = Decimal.Round(CDec(fi.Length / 1024), 0)
                    Dim sSize As String = CType(IIf(dDecFileSize < 1, 1, dDecFileSize), String) + " kB"
                    sSize = sSize.PadLeft(12, CChar(" "))
                    li.SubItems.Add(sSize)
                    li.Tag = fi ' store file reference in the listview item
                    li.SubItems.Add(GetFileDescriptionByExtension(fi.Extension))
                    li.SubItems.Add(fi.LastWriteTime.ToString)
                Else
                    li.ForeColor = Color.LightGray
                    li.Tag = slHandoutFiles.GetByIndex(i)
                End If

                .Items.Add(li)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Records that a student returned files. Called off the UI thread, it re-queues itself with
    ''' BeginInvoke, which returns without waiting, and only the UI-thread call updates the list.
    ''' The row whose text equals the student's UniqueName gets the new status; if none exists a row
    ''' is added.
    ''' </summary>
    Public Sub StudentCollectingStatusChanged(ByVal oStud As clsUser)
        'This is called from threadpool - use safe context

        If APPVIEW.InvokeRequired Then
            Dim args(0) As Object
            args(0) = oStud
            APPVIEW.BeginInvoke(New StudentCollectingStatusChanged_Delegate(AddressOf StudentCollectingStatusChanged), args)
            Exit Sub
        End If

        Dim li As ListViewItem
        Dim status As System.Windows.Forms.ListViewItem.ListViewSubItem

        For Each li In lstFileReturn.Items
            If li.Text.Equals(oStud.UniqueName) Then
                li.SubItems(1).Text = LOCAL.Text("HW_LST_STATUS_COPIED", "Copied ") & " " & oStud.FileTransferredText
                Exit Sub
            End If
        Next
        li = New ListViewItem
        status = New System.Windows.Forms.ListViewItem.ListViewSubItem
        li.Text = oStud.UniqueName
        status.Text = LOCAL.Text("HW_LST_STATUS_COPIED", "Copied") & " " & oStud.FileTransferredText
        li.SubItems.Add(status)
        lstFileReturn.Items.Add(li)
    End Sub
    ''' <summary>
    ''' Checks, and if needed replaces, the collection path before returning is enabled. Empty paths
    ''' lead to the browser; invalid characters or a bad drive form give False; a UNC path is
    ''' normalised and accepted; a local path is accepted only while local folders are allowed.
    ''' Otherwise the user may pick another folder, and Loop While ChangeCollectionPath repeats the
    ''' checks on it until a path passes or the user cancels.
    ''' </summary>
    Private Function VerifyCollectionPath() As Boolean
        Dim sUNCPath As String = "", aTmp() As String
        Do
            txtCollectionPath.Text = txtCollectionPath.Text.Trim
            If txtCollectionPath.Text.Trim.Length = 0 Then
                APPLOG.WriteLine("Collection path was NOT defined -> Info to user")

                If MessageBox.Show(LOCAL.Text("FILECOL_DLG_NOFOLDER", "Collection path has to be defined before collection can be done.") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("FILECOL_DLG_NOACCESS_3", "Would you like to select it now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) <> DialogResult.Yes Then
                    ' Exit Function here returns the Boolean default, False.
                    Exit Function
                End If
                ' A cancelled browse also gives False.
                If Not ChangeCollectionPath(True) Then Exit Function
            End If
            If IsInvalidPathChars(txtCollectionPath.Text, True) Then
                Return False
            End If
            If clsAppController.IsUNCPath(txtCollectionPath.Text, sUNCPath) Then
                ' The text is replaced with the path form IsUNCPath gives back, so later steps
                ' work on that.
                txtCollectionPath.Text = sUNCPath
                Return True
            Else

                aTmp = txtCollectionPath.Text.Split(":")
                ' Only a single drive letter and one colon pass, or a path from the root where
                ' "/" separates the folders (Mono on Linux). "D:\Work" splits into "D" and
                ' "\Work" and is accepted; "Work" gives one part and "D:\a:b" gives three, and
                ' both are rejected.
                Dim bRooted As Boolean = IO.Path.DirectorySeparatorChar = "/"c AndAlso txtCollectionPath.Text.StartsWith("/")
                If Not bRooted AndAlso (Not aTmp.Length.Equals(2) OrElse aTmp(0).Length <> 1) Then
                    MessageBox.Show(LOCAL.Text("HW_DLG_FOLDER_ERR", "Given folder cannot be accepted, because it is not an acceptable folder name!") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("FOLDER", "Folder:") & "  " & txtCollectionPath.Text, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    Return False
                End If
                If Not m_bAcceptLocalFolder Then
                    APPLOG.WriteLine("Collection path was NOT accessible for students -> Info to user")

                    If MessageBox.Show(LOCAL.Text("FILECOL_DLG_FOLDER_ERR", "Selected folder cannot be accepted, because students does not have access to it.") & " " & LOCAL.Text("FILECOL_DLG_SELECTFOLDERFROM_SERVER", "Please select folder from shared network server.") & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("FILECOL_DLG_FOLDER", "Folder: ") & " " & txtCollectionPath.Text & ControlChars.NewLine & ControlChars.NewLine & LOCAL.Text("FILECOL_DLG_NOACCESS_3", "Would you like to select it now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) <> DialogResult.Yes Then
                        Return False
                    End If
                Else
                    Return True
                End If
            End If
        Loop While ChangeCollectionPath(True)
        Return False
    End Function
    ''' <summary>
    ''' Shows a status text. The timer is stopped first so a tick meant for an earlier message
    ''' cannot clear this one early; it restarts only for a non-empty text that should clear itself.
    ''' Red marks a problem, the brand line colour a normal message; Refresh paints at once even
    ''' while the UI thread is busy.
    ''' </summary>
    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)
        tmrStatus.Enabled = False
        lblStatus.Text = sText
        If bHilight Then
            lblStatus.ForeColor = Color.Red
        Else
            lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly Then


                tmrStatus.Enabled = True
            End If 'clear automatically
        End If 'sText.length >0
        lblStatus.Refresh()
    End Sub

#End Region
#Region " Form Controls' Event Handlers "
    ''' <summary>
    ''' Builds the whole layout in code, each control placed relative to one placed before it, so
    ''' the order of these steps matters. CultureChanged runs after placement because it reads
    ''' control widths; the form height and MinimumSize come from the bottom panel, and anchors are
    ''' set last so only later resizes move or stretch controls.
    ''' </summary>
    Private Sub frmHomeWorkView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR

        pnlCaption.Location = New Point(0, 0)
        pnlCaption.BackColor = CAPTION_BG_COLOR
        lblCaption.Location = New Point(20, 10)
        lblTarget.Location = New Point(lblCaption.Left, lblCaption.Top + lblCaption.Height + 10)
        cboReceiver.Top = lblTarget.Top - 3
        ' The combo is moved into the caption panel so it shares the panel's background and
        ' position.
        cboReceiver.Parent = pnlCaption
        pnlCaption.Height = cboReceiver.Top + cboReceiver.Height + 20

        gbHandOut.Location = New Point(lblTarget.Left - 4, pnlCaption.Top + pnlCaption.Height + 20)
        gbHandOut.Width = 680
        With btnAddFile
            .ButtonText = ""
            gbHandOut.Controls.Add(btnAddFile)
            .Parent = gbHandOut
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 70
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonText = ""
            .Location = New Point(10, 25)
            .Visible = True
            .TabStop = False
        End With
        With btnRemoveFile
            .ButtonText = ""
            gbHandOut.Controls.Add(btnRemoveFile)
            .Parent = gbHandOut
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 71
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonText = ""
            .Top = btnAddFile.Top
            .Left = btnAddFile.Left + btnAddFile.Width
            .Visible = True
            .TabStop = False

        End With
        With btnRemoveAll
            .ButtonText = ""
            gbHandOut.Controls.Add(btnRemoveAll)
            .Parent = gbHandOut
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 72
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonText = ""
            .Top = btnRemoveFile.Top
            .Left = btnRemoveFile.Left + btnRemoveFile.Width
            .Visible = True
            .TabStop = False
        End With

        With btnPreview
            gbHandOut.Controls.Add(btnPreview)
            .Parent = gbHandOut
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 62
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonText = ""
            .Top = btnRemoveAll.Top
            .Left = btnRemoveAll.Left + btnRemoveAll.Width + 10
            .Enabled = True
            .TabStop = False
        End With

        chkShowPath.Location = New Point(btnPreview.Left + btnPreview.Width + 20, btnPreview.Top + 3)
        chkShowPath.TabIndex = 0

        With lstFiles
            gbHandOut.Controls.Add(lstFiles)
            .Parent = gbHandOut
            .Height = 200
            .Width = gbHandOut.Width - 10
            .Top = btnAddFile.Top + btnAddFile.Height + 5
            .Left = 5
            .BorderStyle = BorderStyle.Fixed3D
            .AutoArrange = False
            .FullRowSelect = True
            .HideSelection = False
            .View = View.Details
            .AllowDrop = True
            .BackColor = SystemColors.Info

            ' Starting column widths; the name column is recomputed below to fill the remaining
            ' width.
            .Columns.Add("Name", 260, HorizontalAlignment.Left)
            .Columns.Add("Size", 75, HorizontalAlignment.Right)
            .Columns.Add("Type", 150, HorizontalAlignment.Left)
            .Columns.Add("Date Modified", 140, HorizontalAlignment.Left)
            .TabIndex = 1
            .Sorting = SortOrder.Descending
            ' Sorts by name at first; a column click replaces the comparer.
            .ListViewItemSorter = New clsListViewItemComparer(0, lstFiles)
        End With
        ' The group box is sized to end 10 px below the list.
        gbHandOut.Height = lstFiles.Top + lstFiles.Height + 10
        lstFiles.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))


        gbHomeWork.Location = New Point(gbHandOut.Left, gbHandOut.Top + gbHandOut.Height + 15)
        gbHomeWork.Size = New Size(gbHandOut.Width, 160)
        lblHomeWorkCaption.Location = New Point(20, 25)

        txtCollectionPath.Location = New Point(lblHomeWorkCaption.Left, lblHomeWorkCaption.Top + lblHomeWorkCaption.Height + 5)
        txtCollectionPath.Width = gbHomeWork.Width - (2 * txtCollectionPath.Left)
        txtCollectionPath.TabIndex = 2
        With btnBrowse
            gbHomeWork.Controls.Add(btnBrowse)
            .Parent = gbHomeWork
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(txtCollectionPath.Left, txtCollectionPath.Top + txtCollectionPath.Height + 5)
            .TabIndex = 3
        End With
        With btnCollect
            gbHomeWork.Controls.Add(btnCollect)
            .Parent = gbHomeWork
            .Location = New Point(btnBrowse.Left, btnBrowse.Top + btnBrowse.Height + 20)
            .ButtonImageList = BRAND.ilstButton150_20
            ' Toggle behaviour makes each click flip the button between up and down;
            ' btnCollect_ButtonMouseClick reads that state to choose enable or disable.
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.bcbToggle
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 68
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .TabIndex = 4
        End With
        chkOpenFolder.Location = New Point(btnCollect.Left + btnCollect.Width + 20, btnCollect.Top + 3)
        chkOpenFolder.TabIndex = 5

        chkViewReturnStatus.Location = New Point(chkOpenFolder.Left, chkOpenFolder.Top + chkOpenFolder.Height)
        chkViewReturnStatus.TabIndex = 6

        With pnlBottom
            .Location = New Point(0, gbHomeWork.Top + gbHomeWork.Height + 30)
            .BackColor = pnlCaption.BackColor
            .Height = 45
            With btnClose
                pnlBottom.Controls.Add(btnClose)
                .Parent = pnlBottom
                .ButtonImageList = BRAND.ilstButton75_20
                ' Right-aligned with the collect group, 10 px in, and centred vertically in the
                ' bottom panel.
                .Location = New Point(gbHomeWork.Left + gbHomeWork.Width - .Width - 10, (pnlBottom.Height - .Height) / 2)
                .TabIndex = 25
            End With
        End With 'pnlbottom

        lblStatus.Location = New Point(gbHomeWork.Left + 10, btnClose.Top + 3)
        lblStatus.Text = ""
        pnlFileReturn.BackColor = pnlBottom.BackColor
        CultureChanged()
        Me.Height = pnlBottom.Top + pnlBottom.Height + 35
        ' The first computed size is also the minimum, so the window can grow but never shrink
        ' below its layout.
        Me.MinimumSize = Me.Size
        pnlCaption.Width = Me.Width
        pnlBottom.Width = Me.Width

        pnlCaption.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        pnlBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right

        ' The name column takes what the other three columns leave, less 5 px, so no horizontal
        ' scrollbar appears.
        lstFiles.Columns(0).Width = lstFiles.Width - lstFiles.Columns(1).Width - lstFiles.Columns(2).Width - lstFiles.Columns(3).Width - 5

        gbHandOut.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        gbHomeWork.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        lstFiles.Anchor = gbHandOut.Anchor
        btnClose.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
        txtCollectionPath.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        lnkOpenFolder.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        chkShowPath.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        'file return status
        pnlFileReturn.Anchor = gbHandOut.Anchor

        lstFileReturn.Columns(0).Width = lstFileReturn.Width - lstFileReturn.Columns(1).Width - 5
        ' Set last so handlers that test it only react to changes after layout is complete.
        m_bFormLoaded = True
        APPLOG.WriteLine("Homework window opened ")
    End Sub
    Private Sub frmHomeWorkView_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        APPLOG.WriteLine("Homework window closed ")
    End Sub

#Region " Selected Files Listview and Menuitems Event Handlers "
    Private Sub lstFiles_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.SizeChanged
        If m_bFormLoaded Then
            ' Keeps the name column filling the list as the window is resized.
            lstFiles.Columns(0).Width = lstFiles.Width - lstFiles.Columns(1).Width - lstFiles.Columns(2).Width - lstFiles.Columns(3).Width - 5
        End If
    End Sub
    Private Sub lstFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.DoubleClick
        PreviewSelectedFiles()
    End Sub
    Private Sub lstFiles_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstFiles.ColumnClick
        ' Column 3 holds the modified date, so it is compared as DateTime; every other column,
        ' size included, is compared as text.
        If e.Column = 3 Then
            lstFiles.ListViewItemSorter = New clsListViewItemComparer(e.Column, lstFiles, clsListViewItemComparer.ColumnObjectType.TypeDateTime)
        Else
            lstFiles.ListViewItemSorter = New clsListViewItemComparer(e.Column, lstFiles, clsListViewItemComparer.ColumnObjectType.TypeString)
        End If
    End Sub
    Private Sub lstFiles_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstFiles.MouseUp

        ' A right click with nothing selected offers Add and, when the clipboard holds files,
        ' Paste; with a selection it offers Remove, Preview and Copy.
        If e.Button = MouseButtons.Right Then
            If lstFiles.SelectedItems.Count = 0 Then
                mnuRemove.Enabled = False
                mnuPreview.Enabled = False
                mnuAdd.Enabled = True
                mnuCopyToClipboard.Enabled = False

                ' Check if file(s) selected in Windows Explorer is available for pasting.
                Dim oDataObject As DataObject = CType(Clipboard.GetDataObject(), DataObject)
                ' Only FileDrop data enables Paste, even though AddFilesFromClipboard also handles
                ' dropped web content.
                mnuPasteFromClipboard.Enabled = oDataObject.GetDataPresent(DataFormats.FileDrop)
            Else
                mnuRemove.Enabled = True
                mnuPreview.Enabled = True
                mnuAdd.Enabled = False
                mnuCopyToClipboard.Enabled = True
                mnuPasteFromClipboard.Enabled = False
            End If
            ' show context menu
            cmnuFileOp.Show(lstFiles, New Point(e.X, e.Y))
        End If


    End Sub
    ''' <summary>
    ''' File drops get Copy unless the drag started in this list; other data gets Link when it can
    ''' be read as a string, such as a URL from a browser, and None otherwise.
    ''' </summary>
    Private Sub lstFiles_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles lstFiles.DragEnter

        'no stm caching is needed or frm variables check....
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'This is file transfer
            If m_bItemDragging Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Copy
            End If
            Return
        End If

        If e.Data.GetData("System.String") Is Nothing Then
            ' Dragged object is not URI format.
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Link
        End If
    End Sub
    Private Sub lstFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragDrop
        AddFilesFromClipboard(e.Data)
    End Sub
    Private Sub lstFiles_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstFiles.ItemDrag
        Dim oDataObject As New DataObject()
        ' DoDragDrop returns only when the drag ends, so the flag covers the whole drag and
        ' DragEnter can see it.
        m_bItemDragging = True
        CopySelectedFilesToClipboard(oDataObject)
        lstFiles.DoDragDrop(oDataObject, DragDropEffects.Copy)
        m_bItemDragging = False
    End Sub

    Private Sub lstFileReturn_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFileReturn.SizeChanged
        lstFileReturn.Columns(0).Width = lstFileReturn.Width - lstFileReturn.Columns(1).Width - 5
    End Sub
    Private Sub mnuPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreview.Click
        PreviewSelectedFiles()
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        RemoveSelectedHandoutsFromSTM()
    End Sub
    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        ShowFileSelectionDialog()
    End Sub
    Private Sub mnuCopyToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopyToClipboard.Click
        Dim oDataObject As New DataObject()
        CopySelectedFilesToClipboard(oDataObject)
        ' Places the selected paths on the clipboard as a FileDrop list, which the file manager or
        ' this form's Paste can use.
        Clipboard.SetDataObject(oDataObject)
    End Sub


    Private Sub mnuPasteFromClipboard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPasteFromClipboard.Click
        Dim oDataObject As DataObject = CType(Clipboard.GetDataObject(), DataObject)
        AddFilesFromClipboard(oDataObject)
    End Sub
#End Region
#Region " Selected Files Buttons Event Handlers "
    Private Sub btnPreview_ButtonMouseClick(ByVal sender As System.Object) Handles btnPreview.ButtonMouseClick
        PreviewSelectedFiles()
    End Sub
    Private Sub btnAddFile_ButtonMouseClick(ByVal sender As System.Object) Handles btnAddFile.ButtonMouseClick

        ShowFileSelectionDialog()
    End Sub
    Private Sub btnRemoveFile_ButtonMouseClick(ByVal sender As System.Object) Handles btnRemoveFile.ButtonMouseClick
        ' Without a selection only a status message is shown.
        If lstFiles.SelectedItems.Count = 0 Then
            WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), True, True)
            Exit Sub
        End If
        RemoveSelectedHandoutsFromSTM()
    End Sub

    Private Sub btnRemoveAll_ButtonMouseClick(ByVal sender As System.Object) Handles btnRemoveAll.ButtonMouseClick
        ' Removes every handout of the current target without asking for confirmation.
        HandoutFileToSTM(GetCurrentTarget(), Nothing, False, True)


    End Sub
    Private Sub btnClose_ButtonMouseClick(ByVal sender As System.Object) Handles btnClose.ButtonMouseClick
        Me.Close()
    End Sub
    ''' <summary>
    ''' Handles both directions of the toggle. Turning on first checks the path, creates the folder
    ''' if needed, locks path editing and calls EnableCollection(True); any failure before that sets
    ''' the button back to up. Turning off unlocks the path and calls EnableCollection(False).
    ''' </summary>
    Private Sub btnCollect_ButtonMouseClick(ByVal sender As System.Object) Handles btnCollect.ButtonMouseClick
        ' Enable Collector
        If btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsDown Then
            Dim sErrMsg As String = ""

            If Not VerifyCollectionPath() Then
                ' The toggle already shows down, so it is set back to up when the path is
                ' rejected.
                btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsUp
                Exit Sub
            End If
            'create the folder if not already existed

            Try
                ' DirectoryInfo.Create also makes any missing parent folders.
                Dim di As New DirectoryInfo(txtCollectionPath.Text)
                If Not di.Exists Then
                    di.Create()
                End If 'create folder
                btnCollect.ButtonText = LOCAL.Text("HW_BTN_COLL_DISABLE", "Disable returning")
                txtCollectionPath.Enabled = False
                btnBrowse.Enabled = False
                EnableCollection(True)
                'Must open to let write there!
                If chkOpenFolder.Checked Then
                    System.Diagnostics.Process.Start(txtCollectionPath.Text)
                End If

            Catch uaEx As System.UnauthorizedAccessException
                sErrMsg = uaEx.Message
                APPMODEL.OwnExceptionHandling = True
                LogException(uaEx)
            Catch ioEx As System.IO.IOException
                sErrMsg = ioEx.Message
                APPMODEL.OwnExceptionHandling = True
                LogException(ioEx)
            Catch nsEx As System.NotSupportedException
                sErrMsg = nsEx.Message
                APPMODEL.OwnExceptionHandling = True
                LogException(nsEx)
            Catch ioEx As System.InvalidOperationException
                ' These two exception kinds leave sErrMsg empty, so they are only logged and the
                ' button keeps its down state.
                sErrMsg = ""
                APPMODEL.OwnExceptionHandling = True
                LogException(ioEx)
            Catch winEx As System.ComponentModel.Win32Exception
                sErrMsg = ""
                APPMODEL.OwnExceptionHandling = True
                LogException(winEx)
            End Try 'Directory
            ' A message here means the folder could not be made or opened, and the button is set
            ' back to up.
            If sErrMsg.Length > 0 Then
                MessageBox.Show(LOCAL.Text("FILECOL_DLG_CREATE_ERR", "Creating collection folder failed") & ControlChars.NewLine & ControlChars.NewLine & sErrMsg & ControlChars.NewLine & ControlChars.NewLine, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsUp
            End If
        Else
            ' Disable Collector
            btnCollect.ButtonText = LOCAL.Text("HW_BTN_COLL_ALLOW", "Allow returning")
            txtCollectionPath.Enabled = True
            btnBrowse.Enabled = True
            EnableCollection(False)
        End If ' buttonstate
        ' Repaints the button so state and caption changes made above are shown.
        btnCollect.ButtonRefresh()

    End Sub 'btnCollect_ButtonMouseClick
    Private Sub btnBrowse_ButtonMouseClick(ByVal sender As System.Object) Handles btnBrowse.ButtonMouseClick
        ' Only changes the path text and root; returning is not started until btnCollect is
        ' pressed.
        ChangeCollectionPath(True)
    End Sub 'btnBrowse_ButtonMouseClick
#End Region
#Region " Other Controls' Event Handlers "
    Private Sub lnkOpenFolder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOpenFolder.LinkClicked

        OpenCollectFolder()
    End Sub

    Private Sub cboReceiver_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboReceiver.SelectedIndexChanged
        ' Switching target refreshes the handout list and collect button; nothing runs while Load
        ' is still filling the combo.
        If m_bFormLoaded Then
            Dim oTarget As Object
            oTarget = GetCurrentTarget()
            If Not oTarget Is Nothing Then
                UpdateHandoutFilesList(oTarget)
                UpdateCollectButtonState(oTarget)
            End If
        End If

    End Sub


    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' The timer is not stopped here; WriteStatus stops and restarts it for each new message.
        lblStatus.Text = ""
    End Sub

    Private Sub chkShowPath_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowPath.CheckedChanged
        ' The list shows full paths or names depending on the checkbox, so it is rebuilt on each
        ' change after loading.
        If m_bFormLoaded Then
            UpdateHandoutFilesList(GetCurrentTarget)
        End If

    End Sub
    Private Sub chkViewReturnStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkViewReturnStatus.CheckedChanged
        ' The return status panel is shown or hidden only while returning is on; otherwise
        ' EnableCollection decides when it appears.
        If btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsDown Then
            pnlFileReturn.Visible = chkViewReturnStatus.Checked
        End If

    End Sub
    Private Sub pnlFileReturn_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFileReturn.VisibleChanged
        If pnlFileReturn.Visible Then
            ' Places the panel at the top of the handout group, its right edge 20 px beyond the
            ' group's width.
            pnlFileReturn.Location = New Point(gbHandOut.Width - pnlFileReturn.Width + 20, gbHandOut.Top)
        End If
    End Sub
    Private Sub chkOpenFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOpenFolder.CheckedChanged
        ' Ticking the box while returning is on opens the folder right away instead of waiting for
        ' the next enable.
        If btnCollect.ButtonState = CmdButton.CmdButton.ButtonStateType.bsDown And chkOpenFolder.Checked Then
            OpenCollectFolder()
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Matches StudentCollectingStatusChanged so that method can pass itself to BeginInvoke.
    ''' </summary>
    Private Delegate Sub StudentCollectingStatusChanged_Delegate(ByVal oStud As clsUser)

#End Region

End Class
