' Handles the preferences form's live-stream server list, its log-file actions, the inline editing
' of tutor path settings and two one-shot timers. Select and Deselect set
' APPMODEL.VideoStreamServer and lblSelectedStreamer, and Remove clears them. When
' APPSETTINGS.WritingPossible is true, each of these also saves the setting. Otherwise it turns
' lnkApplicationException red, and then it rebuilds the list with UpdateStreamServersList. Path
' labels open a TxtInput control on mouse-up, and txtInputCtrl_InputAccepted checks and applies
' the result by source control. The m_bOpenDenied flag links those two handlers, and
' m_sZipFileFullname carries the chosen archive path from lnkLogsCompress_LinkClicked into
' ZipLogFiles.
Imports System.IO
Imports BrandPridelio
Imports CMCCommon
Imports CmdButton
Imports MixerControl
Imports Pridelio.Speech
Imports TxtInput

Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form


    '---------------------------------------------------------------------
    'Streaming preferences

    Private Sub btnStreamServerRemove_ButtonMouseClick(ByVal sender As Object) _
            Handles btnStreamServerRemove.ButtonMouseClick

        ' Remove acts only on the first selected item; with nothing selected it returns at once.
        If lstStreamers.SelectedItems.Count = 0 Then
            Return
        End If

        Dim oStreamer As StreamerServer
        oStreamer = CType(lstStreamers.SelectedItems(0).Tag, StreamerServer)

        ' Removing the server shown as selected (case-sensitive match of its Address with the
        ' label) first needs the change confirmed; a refusal stops before the removal prompt.
        If CStr(oStreamer.Server(Streamer.Properties.Address)).Equals(lblSelectedStreamer.Text) AndAlso
                (Not ConfirmStreamerChange()) Then
            Return
        End If

        ' A second confirmation, naming the item's text, is needed before anything is removed.
        If Not (ConfirmStreamerRemove(lstStreamers.SelectedItems(0).Text)) Then
            Return
        End If

        ' AliveStreamServers is keyed by the list item's text, and the entry is removed only if
        ' that key is present.
        If APPMODEL.AliveStreamServers.ContainsKey(lstStreamers.SelectedItems(0).Text) Then
            APPMODEL.AliveStreamServers.Remove(lstStreamers.SelectedItems(0).Text)
        End If

        oStreamer = CType(lstStreamers.SelectedItems(0).Tag, StreamerServer)
        ' The model's server is cleared only when it is the very same StreamerServer instance as
        ' the tag (reference comparison with Is), and the label is blanked with it.
        If Not (APPMODEL.VideoStreamServer Is Nothing) AndAlso
                (APPMODEL.VideoStreamServer Is CType(oStreamer, StreamerServer)) Then
            APPMODEL.VideoStreamServer = Nothing
            lblSelectedStreamer.Text = ""
        End If

        ' The address is also dropped from MySTM, keyed by the list item's text.
        MySTM.RemoveServerAddress(lstStreamers.SelectedItems(0).Text)

        ' The settings file is changed only when writing is possible; otherwise the red link is
        ' the only sign, while the in-memory removals above stay in effect.
        If APPSETTINGS.WritingPossible Then
            APPSETTINGS.DeleteStreamer(lstStreamers.SelectedItems(0).Text)
            ShowSettingSucceededStatus()
        Else
            lnkApplicationException.LinkColor = Color.Red
        End If

        ' The list is rebuilt and the streamer buttons are re-enabled on both the write and
        ' no-write paths.
        UpdateStreamServersList()
        EnableStreamerButtons(True)
    End Sub

    Private Sub btnStreamServerSelect_ButtonMouseClick(ByVal sender As Object) _
            Handles btnStreamServerSelect.ButtonMouseClick

        If lstStreamers.SelectedItems.Count = 0 Then
            Return
        End If

        Dim oStreamer As New StreamerServer
        oStreamer = CType(lstStreamers.SelectedItems(0).Tag, StreamerServer)

        ' Choosing the server already shown in the label is a no-op and asks no confirmation.
        If CStr(oStreamer.Server(Streamer.Properties.Address)).Equals(lblSelectedStreamer.Text) Then
            Return
        End If

        If Not (ConfirmStreamerChange()) Then
            Return
        End If

        oStreamer = CType(lstStreamers.SelectedItems(0).Tag, StreamerServer)

        ' Only a server whose IsConnected property converts to True can become the default;
        ' otherwise a localized warning is shown and nothing changes.
        If Not CBool(oStreamer.Server(Streamer.Properties.IsConnected)) Then
            MessageBox.Show(LOCAL.Text("PREFS_DLG_STREAMER_CONNECTION", "Connection to the video streamer has to be established before it can be selected to a default streamer."),
                Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' The model is set first, and the label and the saved SelectedStreamerAddress are then
        ' both read back from the model's Address.
        APPMODEL.VideoStreamServer = oStreamer

        lblSelectedStreamer.Text = CStr(APPMODEL.VideoStreamServer.Server(Streamer.Properties.Address))
        If APPSETTINGS.WritingPossible Then
            APPSETTINGS.SelectedStreamerAddress = CStr(APPMODEL.VideoStreamServer.Server(Streamer.Properties.Address))
            ShowSettingSucceededStatus()
            ' CultureChanged on the controller is called only on the path where the setting was
            ' written.
            APPMODEL.Controller.CultureChanged()
        Else
            lnkApplicationException.LinkColor = Color.Red
        End If

        UpdateStreamServersList()
    End Sub

    Private Sub btnStreamServerDeselect_ButtonMouseClick(ByVal sender As Object) _
            Handles btnStreamServerDeselect.ButtonMouseClick
        ' An empty label means no server is selected, so there is nothing to deselect.
        If lblSelectedStreamer.Text.Length = 0 Then
            Return
        End If

        If Not (ConfirmStreamerChange()) Then
            Return
        End If

        ' Deselecting clears the label and the model and saves an empty SelectedStreamerAddress.
        lblSelectedStreamer.Text = ""
        APPMODEL.VideoStreamServer = Nothing
        If APPSETTINGS.WritingPossible Then
            APPSETTINGS.SelectedStreamerAddress = ""
            ShowSettingSucceededStatus()
            APPMODEL.Controller.CultureChanged()
        Else
            lnkApplicationException.LinkColor = Color.Red
        End If

        UpdateStreamServersList()
    End Sub

    Private Sub btnVideoCardConfig_ButtonMouseClick(ByVal sender As Object) _
            Handles btnVideoCardConfig.ButtonMouseClick

        ' Card setup runs only when the local video server is selected; the card ID comes from
        ' APPMODEL.VideoStreamServer, not from the list selection.
        If Not clsAppController.IsLocalVideoServerSelected() Then
            Return
        End If

        Dim nCardID As Integer
        nCardID = CInt(APPMODEL.VideoStreamServer.Server(Streamer.Properties.VideoCardID))

        APPLOG.WriteLine("<- Open videocard conf form  CardID: " & nCardID.ToString)
        MySTM.Statemanager.StreamerOperations.ConfigureLocalStreamer(nCardID)
    End Sub

    Private Sub lnkWaitCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles lnkWaitCancel.Click

        ' Cancelling the wait message re-enables the streamer buttons and the license refresh
        ' button.
        ShowWaitMessage(False, "")
        EnableStreamerButtons(True)
        btnRefreshLicense.Enabled = True
    End Sub

    Private Sub lnkStreamCompnentMissing_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
            Handles lnkStreamCompnentMissing.LinkClicked

        lnkStreamCompnentMissing.Visible = False
    End Sub

    Private Sub lstStreamers_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstStreamers.ColumnClick

        ' Each column click installs a new comparer for that column; assigning ListViewItemSorter
        ' makes the ListView re-sort its items.
        lstStreamers.ListViewItemSorter = New clsListViewItemComparer(e.Column, lstStreamers)
    End Sub

    Private Sub lstStreamers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStreamers.DoubleClick
        'Turn selected streamer server to in-use server
        If lstStreamers.SelectedItems.Count <> 1 Then
            Return
        End If

        btnStreamServerSelect_ButtonMouseClick(btnStreamServerSelect)
    End Sub

    Private Sub lstStreamers_SelectedIndexChanged(ByVal sender As Object, _
                                                  ByVal e As System.EventArgs) Handles lstStreamers.SelectedIndexChanged
        ' Selection events raised before the form has finished loading are ignored.
        If Not m_bFormLoaded Then
            Return
        End If

        ' With zero or several items selected only Edit is disabled; Remove keeps its state.
        If lstStreamers.SelectedItems.Count <> 1 Then
            btnStreamServerEdit.Enabled = False
            Return
        End If

        'disable/enable streamer configuration controls for selected streamer server
        If CType(lstStreamers.SelectedItems(0).Tag, StreamerServer).Server(Streamer.Properties.VideoCardID) IsNot Nothing Then
            btnStreamServerRemove.Enabled = False
            btnStreamServerEdit.Enabled = False
        Else
            btnStreamServerRemove.Enabled = True
            btnStreamServerEdit.Enabled = True
        End If

        UpdateStreamServerConfigurationControls()
    End Sub

#Region "Log files"
    '----------------------------------------------------------------------------
    'log file related event handlers
    Private Sub ZipLogFiles()
        ' The whole log folder is compressed into m_sZipFileFullname, which must already have been
        ' set by the compress link handler.
        Dim dir As New IO.DirectoryInfo(APPLOG.FilePath)

        Dim sErr As String = ""
        If CompressDirectoryFiles(dir, m_sZipFileFullname, sErr) Then
            WriteStatus(LOCAL.Text("PREFS_STATUS_LOGS_SAVED", "System logs saved"), False, True)
            Return
        End If

        ' On failure the wait message is closed before the warning, which appends the error text
        ' from CompressDirectoryFiles.
        CloseWaitMessage()

        'Notify user about error
        System.Windows.Forms.MessageBox.Show(
            LOCAL.Text("PREFS_DLG_COMP_FAILED", "Compressing system log files failed") &
            ControlChars.CrLf & ControlChars.CrLf & sErr,
            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning,
            MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        WriteStatus(LOCAL.Text("PREFS_STATUS_COMP_FAILED", "Compressing files failed"), True, True)
    End Sub
    ''' <summary>
    ''' Returns a new array holding lstFiles' entries followed by the full paths of the files in
    ''' oDir, without subfolders. For example, 2 existing entries and 3 files give nExistingCount 2,
    ''' ReDim to upper bound 2+2=4, and the new paths at indices 2 to 4. An empty folder gives an
    ''' upper bound of -1, so nothing is added, and Nothing plus an empty folder yields an empty
    ''' array.
    ''' </summary>
    Private Function AppendFilesToList(oDir As DirectoryInfo, lstFiles As String()) As String()
        Dim oNewFile As FileInfo
        Dim nFile As Integer
        Dim nExistingCount As Integer
        Dim allFiles() As String = Nothing

        Dim allNewFiles() As FileInfo = oDir.GetFiles()
        Dim newFiles(allNewFiles.GetUpperBound(0)) As String
        For nFile = 0 To allNewFiles.GetUpperBound(0)
            oNewFile = New FileInfo(allNewFiles(nFile).FullName)
            newFiles(nFile) = oNewFile.FullName
        Next nFile

        If lstFiles Is Nothing Then
            nExistingCount = 0
        Else
            nExistingCount = lstFiles.GetUpperBound(0) + 1
            ' The input is cloned, so the array the caller passed in is never written to.
            allFiles = CType(lstFiles.Clone(), String())
        End If

        ReDim Preserve allFiles(nExistingCount + newFiles.GetUpperBound(0))
        For nFile = 0 To newFiles.GetUpperBound(0)
            allFiles(nFile + nExistingCount) = newFiles(nFile)
        Next nFile

        ' The caller receives its own copy of the combined array.
        Return CType(allFiles.Clone(), String())
    End Function

    Private Sub rbLogs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rbLogsExtended.CheckedChanged

        ' Changes made while the form loads do not alter logging.
        If Not m_bFormLoaded Then
            Return
        End If

        ' ExtremeLogging follows only the checked state of rbLogsExtended, and each switch is
        ' written to the log.
        APPMODEL.ExtremeLogging = rbLogsExtended.Checked
        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("System logging changed to    Extended")
        Else
            APPLOG.WriteLine("System logging changed to    Standard")
        End If
    End Sub

    Private Sub lnkLogsOpen_LinkClicked(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                        Handles lnkLogsOpen.LinkClicked
        'open log folder in explorer
        Dim dir As New IO.DirectoryInfo(APPLOG.FilePath)
        ' If the log folder does not exist, nothing is opened.
        If Not dir.Exists Then
            Return
        End If
        ' Constructing clsProcessStarter with the folder path is the only step; the instance is
        ' not kept.
        Dim ps As New clsProcessStarter(dir.FullName)
    End Sub

    Private Sub lnkLogsCompress_LinkClicked(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                            Handles lnkLogsCompress.LinkClicked
        'Compress the system log files to a new Zip file
        Dim saveAsDlg As New SaveFileDialog
        ' A fixed subfolder of the system temp path is created if missing, so the dialog's initial
        ' file name points into an existing folder.
        Dim temp As New DirectoryInfo(System.IO.Path.GetTempPath & "PridelioLogCollect")
        Dim zip As FileInfo

        Try
            If Not (temp.Exists) Then
                temp.Create()
            End If

            Dim diRes As DialogResult
            With saveAsDlg
                .Title = LOCAL.Text("PREFS_DLG_SAVELOGSAS", "Save the system logs as...")
                .FileName = System.IO.Path.GetTempPath & "PridelioLogCollect" & System.IO.Path.DirectorySeparatorChar &
                    "Pridelio log files"
                .Filter = "ZIP (*.ZIP)|*.ZIP"
                .ValidateNames = True
                .OverwritePrompt = True

                diRes = .ShowDialog()
                ' The file name is stored before the result is checked, so after Cancel the field
                ' still holds the dialog's name.
                m_sZipFileFullname = .FileName
                .Dispose()
            End With

            ' Cancel ends here, before any file is deleted or compressed.
            If diRes = DialogResult.Cancel Then
                Return
            End If

            zip = New FileInfo(m_sZipFileFullname)
            ' An existing archive of that name is deleted first; the dialog's OverwritePrompt has
            ' already asked the user about it.
            If zip.Exists Then
                zip.Delete()
            End If

            APPLOG.WriteLine("Compressing system logs to   File: " & m_sZipFileFullname)
            WriteStatus(LOCAL.Text("PREFS_STATUS_COMP_FILES", "Compressing system log files..."), False, False)
            modMain.ShowWaitMessage(LOCAL.Text("PREFS_MSG_COMP_FILES",
                "Compressing log files, please wait..."))

            ' The status line and wait message are shown before compressing, and ZipLogFiles
            ' reports the outcome.
            ZipLogFiles()
        Catch ex As Exception
            ' Any exception from folder creation, the dialog, the delete or the compression is
            ' caught; OwnExceptionHandling is set before the exception is logged.
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Sub

    Private Sub lnkLogsTutor_LinkClicked(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                         Handles lnkLogsTutor.LinkClicked
        APPLOG.OpenCurrentLogfile()
    End Sub

    Private Sub lnkLogsRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles lnkLogsRemove.Click

        ' Temporary player files are removed before the log files, and the success status is
        ' written after both calls without any check.
        RemoveTutorplayerTemporaryFiles()

        RemoveLogFiles()

        WriteStatus(LOCAL.Text("PREFS_STATUS_SYSLOGSREMOVED", "System logs removed"), False, True)
    End Sub
#End Region

#Region "Tutor settings"
    Private Sub btnSystemConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnSystemConfig.Click
        ' Cancelling the confirmation dialog leaves the study configuration closed.
        If ShowOpenSystemConfigDialog(LOCAL.Text("PREFS_DLG_CHANGE_SETTING",
            "Change system configuration settings")) = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        ' The study configuration opens on its general tab with no item preselected.
        clsAppController.ExecuteStudyConfig(BrandPridelio.TutorCommon.StudyConfigTab.eGeneral, BrandPridelio.TutorCommon.StudyConfigItem.eNone)
    End Sub

    '----------------------------------------------------------------------------
    Private Sub EditBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles _
        lnkAppListPathEdit.MouseUp,
        lnkClassDirEdit.MouseUp,
        lnkDocFolderEdit.MouseUp,
        lnkExamColFolderEdit.MouseUp,
        lnkExamTestFolderEdit.MouseUp,
        lnkInternetBrowserEdit.MouseUp,
        lnkMediaFileDirEdit.MouseUp,
        lnkSessionFolderEdit.MouseUp,
        lnkStudCollPathEdit.MouseUp,
        lnkStudUpdPathEdit.MouseUp,
        lnkTutorPlayerEdit.MouseUp,
        lnkVocabFolderEdit.MouseUp,
        lnkWebFilePathEdit.MouseUp

        ' InputAccepted sets this flag when a student collection folder is rejected; the next
        ' mouse-up is then swallowed, the flag cleared and the cursor reset.
        If m_bOpenDenied Then
            m_bOpenDenied = False
            APPVIEW.Cursor = Cursors.Default
            Return
        End If


        Dim ctrl As Control
        Dim sWindowText As String

        'sender is pathname label/text box control 
        ctrl = CType(sender, Control)
        ' The control's Tag string is both the input control's window text and the folder opened
        ' on right-click.
        sWindowText = CType(ctrl.Tag, String)

        'Left-click opens/show control in edit mode 
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The edit box spans from the label's left edge to 8 pixels short of the parent's
            ' right edge and is 4 pixels taller; a parent 500 wide with Left 120 and Height 20
            ' gives 372 by 24.
            Dim csize As New Size(CInt(ctrl.Parent.Width - ctrl.Left - 8), CInt(ctrl.Height + 4))
            ShowTextInputControl(ctrl, csize, sWindowText)
            Return
        End If

        ' If in normal (non-edit) mode, open containing dir
        If (sender Is lnkInternetBrowserEdit) Then
            Return
        End If


        ' Only a right-click opens the folder in Explorer; other buttons do nothing.
        If e.Button <> Windows.Forms.MouseButtons.Right Then
            Return
        End If

        OpenFolderWithWinExplorer(sWindowText)
    End Sub

    Private Sub txtInputCtrl_InputAccepted(ByVal sender As Object, ByVal e As TxtInput.EventArgs)
        Dim txtControl As TxtInput.InputCtrl
        txtControl = CType(sender, TxtInput.InputCtrl)
        ' The input control is closed and the source label shown again before the result is looked
        ' at, whether or not input was cancelled.
        CloseTextInputControl(txtControl)
        CType(e.Source, Control).Visible = True

        If Not e.Canceled Then

            Dim lCtrl As Control
            lCtrl = CType(e.Source, Control)

            ' The class folder text is not trimmed here. Empty text skips the creation check but
            ' still reaches VerifyAndCreateTutorClassDirectory.
            If e.Source Is lnkClassDirEdit Then
                'notify if dir name contains invalid characters
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    'if dir name changed then notify if not able to create the dir.
                    If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                        VerifyAndCreateTutorClassDirectory(e.Text)
                    End If
                End If
            ElseIf e.Source Is lnkTutorNameEdit Then
                ' An empty or blank tutor name is ignored, and the label keeps its old text.
                If e.Text.Trim.Length <= 0 Then Return
                lnkTutorNameEdit.Text = e.Text.Trim
                ApplyTutorName(lnkTutorNameEdit.Text)
            ElseIf (e.Source Is lnkStudCollPathEdit) Then
                ' Trimming spaces and then trailing separators turns " C:\Data\Coll\ " into
                ' "C:\Data\Coll"; a drive root such as "C:\" becomes "C:".
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                If VerifyDirectoryInputString(e.Text, lCtrl.Text) Then
                    ' A non-empty folder that fails verification is not applied; m_bOpenDenied is
                    ' set so the following mouse-up does not reopen the editor.
                    If e.Text.Trim.Length > 0 AndAlso Not VerifyStudentCollectionFolder(e.Text.Trim, True) Then
                        m_bOpenDenied = True
                        Return
                    End If
                    ApplyStudentCollectionFolder(e.Text.Trim)
                    APPLOG.WriteLine("Collection folder changed    " & e.Text)
                End If
            ElseIf e.Source Is lnkSessionFolderEdit Then
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                If VerifyDirectoryInputString(e.Text, lCtrl.Text) Then
                    ' Saving and verifying the session folder are left to
                    ' VerifyAndSaveSessionFilesFolder.
                    VerifyAndSaveSessionFilesFolder(e.Text.Trim)
                End If
            ElseIf e.Source Is lnkMediaFileDirEdit Then
                ' Empty text is accepted and saved without a creation check; non-empty text must
                ' pass VerifyAndCreateDirectory before the model and the label are updated.
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                'notify if dir name contains invalid characters
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    'notify if not able to create the dir.
                    If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                        APPMODEL.TutorPreference.MediaFileFolder = e.Text
                        ApplyAndSaveEditedValue(e.Source, e.Text)
                        APPLOG.WriteLine("Media files dir   changed    " & e.Text)
                    End If
                End If
            ElseIf e.Source Is lnkWebFilePathEdit Then
                ' Same pattern as the media folder, applied to WebPolicyFileFolder.
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                'notify if not able to create the dir.
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    'if dir name changed then notify if not able to create the dir.
                    If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                        APPMODEL.TutorPreference.WebPolicyFileFolder = e.Text
                        ApplyAndSaveEditedValue(e.Source, e.Text)
                        APPLOG.WriteLine("Web policy folder changed    " & e.Text)
                    End If
                End If
            ElseIf e.Source Is lnkDocFolderEdit Then
                ' Same pattern, applied to DocumentFolder.
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                'notify if not able to create the dir.
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    'if dir name changed then notify if not able to create the dir.
                    If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                        APPMODEL.TutorPreference.DocumentFolder = e.Text
                        ApplyAndSaveEditedValue(e.Source, e.Text)
                        APPLOG.WriteLine("Document folder changed      " & e.Text)
                    End If
                End If
            ElseIf e.Source Is lnkVocabFolderEdit Then
                ' Same pattern, applied to VocabFolder.
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)

                'notify if not able to create the dir.
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    'if dir name changed then notify if not able to create the dir.
                    If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                        APPMODEL.TutorPreference.VocabFolder = e.Text
                        ApplyAndSaveEditedValue(e.Source, e.Text)
                        APPLOG.WriteLine("Vocabulary folder changed      " & e.Text)
                    End If
                End If
            ElseIf e.Source Is lnkExamColFolderEdit Then
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)

                'notify if dir name contains invalid characters
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    ' After the character check, the exam collection folder is checked and saved
                    ' by its own routine.
                    VerifyAndSaveExamCollectionFolder(e.Text)
                End If
            ElseIf e.Source Is lnkExamTestFolderEdit Then
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)

                'notify if dir name contains invalid characters
                If (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    'if dir name changed then notify if not able to create the dir.
                    If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                        ' After saving, the exam test label is brought to the front of its
                        ' siblings.
                        APPMODEL.TutorPreference.ExamTestFolder = e.Text
                        ApplyAndSaveEditedValue(e.Source, e.Text)
                        lnkExamTestFolderEdit.BringToFront()
                        APPLOG.WriteLine("Exam test files changed      " & e.Text)
                    End If
                End If
            ElseIf e.Source Is lnkInternetBrowserEdit Then
                ' The browser setting is applied only when the text differs from the current
                ' label, ignoring case.
                If Not e.Text.ToUpperInvariant.Equals(lCtrl.Text.ToUpperInvariant, System.StringComparison.InvariantCulture) Then
                    ApplyBrowsers(e.Text)
                End If
            ElseIf e.Source Is lnkTutorPlayerEdit Then
                ' The player path is applied only when it differs from the current label, ignoring
                ' case.
                If Not e.Text.ToUpperInvariant.Equals(lCtrl.Text.ToUpperInvariant, System.StringComparison.InvariantCulture) Then
                    ApplyTutorPlayer(e.Text)
                End If
            ElseIf e.Source Is lnkStudUpdPathEdit Then
                'Software update files validity notification is done when
                'player/update exe is selected
                If Not e.Text.ToUpperInvariant.Equals(lCtrl.Text.ToUpperInvariant, System.StringComparison.InvariantCulture) AndAlso
                        Not IsInvalidPathChars(e.Text, True) Then
                    ' Reached only when the text differs ignoring case and IsInvalidPathChars
                    ' finds no invalid characters.
                    VerifyInputAndCopyStudentUpdateFile(e.Text)
                End If
            ElseIf e.Source Is lnkAppListPathEdit Then
                e.Text = e.Text.Trim
                e.Text = e.Text.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                ' Invalid characters end the handler early; otherwise the same empty-or-creatable
                ' rule as the other folders applies.
                If Not (VerifyDirectoryInputString(e.Text, lCtrl.Text)) Then
                    Return
                End If
                If (e.Text.Trim.Length <= 0 OrElse VerifyAndCreateDirectory(e.Text.Trim)) Then
                    APPMODEL.TutorPreference.AppListFileFolder = e.Text
                    ApplyAndSaveEditedValue(e.Source, e.Text)
                    APPLOG.WriteLine("App list folder changed      " & e.Text)
                End If
            End If
        End If
    End Sub
#End Region

    Private Sub tmrStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' A one-shot timer: it clears the status line and then stops itself.
        lblStatus.Text = ""
        tmrStatus.Enabled = False
    End Sub

    Private Sub tmrWaitMessage_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrWaitMessage.Tick
        ' Stops itself first, then closes the wait message and re-enables the thumbnail panel.
        tmrWaitMessage.Enabled = False
        CloseWaitMessage()
        pnlTutorThumbnail.Enabled = True
    End Sub

    ''' <summary>
    ''' Values are 0 to 4 in declaration order, from Tutor to System.
    ''' </summary>
    Public Enum TabID As Integer
        Tutor
        Login
        Settings
        LiveStream
        System
    End Enum

#Region " Delegation declarations "
    Private Delegate Sub Delegate_UpdateServerAddress()
#End Region
End Class
