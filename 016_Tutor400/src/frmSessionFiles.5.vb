' Manages the visible state of a form that shows a tutor folder browser beside per-session file
' lists: showing controls, filling and sizing the list views, writing status and wait messages,
' confirming overwrites and opening audio in the player. UpdateFilelist is the central path: it
' reads the folder mapped to a list ID in m_colDefaultFolders, adds rows tagged with their
' FileInfo or DirectoryInfo, marks which sessions each file is launched to, and then recomputes
' the up-directory and launch buttons. UpdateFilelist, WriteStatus, ShowWaitInfo and
' SetFocusToSelectedFileList re-post themselves with BeginInvoke when called off the UI thread.
' The first three also return early once m_bClosing is set, and ShuttingDownApplication sets that
' flag before it stops watchers and the copy thread.
Imports System.ComponentModel
Imports CmdButton
Imports BrandPridelio.TutorCommon

Partial Public Class frmSessionFiles
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' When True, ShowControls changes nothing, so every control keeps its current visibility.
    ''' </summary>
    Dim m_bDesignMode As Boolean
#End Region

#Region "User interface handling"

    ''' <summary>
    ''' Makes the form's buttons, labels and file lists visible
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowControls()
        If Not m_bDesignMode Then
            ' In skinny mode the close, close-all, copy-launch, launch and launch-from buttons
            ' stay hidden; every other button is shown in either mode.
            Dim bIsSkinnyMode As Boolean = APPMODEL.ApplicationMode.Equals(BRAND.APPMODE_SKINNY)
            btnSes = New CmdButton.CmdButton

            'Make visible possible session buttons
            For Each btnSes In m_colButtons.Values
                ' A session button is shown unless its Tag refers to the same string object as the
                ' "ONLINE" literal, because IsNot compares references rather than text.
                If btnSes.Tag IsNot "ONLINE" Then btnSes.Visible = True
            Next
            btnAddFile.Visible = True
            btnAll.Visible = True
            btnCloseFile.Visible = Not bIsSkinnyMode
            btnCloseAllFiles.Visible = Not bIsSkinnyMode
            ' Copy-launch needs both conditions: the form is not in skinny mode and
            ' m_iFileLaunchMode is 1.
            btnCopyLaunch.Visible = Not bIsSkinnyMode And m_iFileLaunchMode.Equals(1)
            btnCopytoSes.Visible = True
            btnCopytoTutor.Visible = True
            btnCreateDir.Visible = True
            btnDirUp.Visible = True
            btnLaunch.Visible = Not bIsSkinnyMode
            btnLaunchFrom.Visible = Not bIsSkinnyMode
            btnPreview.Visible = True
            btnRemoveFile.Visible = True
            btnHandout.Visible = APPMODEL.HomeWorkEnabled
            btnClose.Visible = True
            btnMenu.Visible = True
            btnAnywhere.Visible = True
            lblSessionfiles.Visible = True
            lblTutorfiles.Visible = True
            lblSplitter.Visible = True
            ' The default cursor is restored on both the main application view and this form.
            APPVIEW.Cursor = System.Windows.Forms.Cursors.Default
            Cursor = Cursors.Default
            lstTutorFiles.Visible = True

            ' Walks the file list collection by position, so every list view is shown, whatever
            ' its ID.
            For i = 0 To m_colFileLists.Count - 1
                DirectCast(m_colFileLists.GetByIndex(i), ListView).Visible = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refills the root folder listing and keeps current selected folder
    ''' </summary>
    ''' <param name="sFilelistID">Either session ID or 10000 for tutor</param>
    ''' <remarks>Used to refresh file list before or after file operations</remarks>
    Private Sub UpdateFilelist(ByVal sFilelistID As String)
        ' An empty selection name matches no row, so the refreshed list ends up with its first row
        ' selected.
        UpdateFilelist(sFilelistID, "")
    End Sub

    ''' <summary>
    ''' Rebuilds one list from disk and reselects the row whose text equals sSelectItem, or the
    ''' first row if none matches. Only the tutor list (its list view is lstTutorFiles) browses
    ''' subfolders; session lists always show the files of their root folder.
    ''' </summary>
    Private Sub UpdateFilelist(ByVal sFilelistID As String, ByVal sSelectItem As String)
        If APPMODEL.ApplicationShuttingDown Then Return
        If m_bClosing Then Return

        ' The two arguments are packed in parameter order so the queued call reaches this same
        ' two-argument overload on the UI thread.
        If Me.InvokeRequired Then
            Dim args(1) As Object
            args(0) = sFilelistID
            args(1) = sSelectItem
            Me.BeginInvoke(New UpdateFilelist_Delegate(AddressOf UpdateFilelist), args)
            Exit Sub
        End If

        ' Checked again because a call queued by BeginInvoke can run after closing has begun.
        If m_bClosing Then Return

        Dim sType As String
        Dim lstVwItm As ContentLibraryListViewItem = Nothing
        Dim lst As ListView

        Try

            ' An ID with no list view changes nothing here, but the Finally block still updates
            ' the buttons.
            If m_colFileLists.ContainsKey(sFilelistID) Then
                Dim dirLib As System.IO.DirectoryInfo = Nothing
                lst = DirectCast(m_colFileLists.Item(sFilelistID), ListView)
                lst.Items.Clear()

                If lst Is lstTutorFiles Then
                    ' The tutor browse position is created lazily from the tutor's default folder
                    ' and is then kept between refreshes, so navigation survives a refresh.
                    If m_oCurrentTutorDirectory Is Nothing Then
                        m_oCurrentTutorDirectory = New System.IO.DirectoryInfo(CStr(m_colDefaultFolders.Item(sFilelistID)))
                    End If

                    dirLib = New System.IO.DirectoryInfo(m_oCurrentTutorDirectory.FullName)
                Else
                    dirLib = New System.IO.DirectoryInfo(CStr(m_colDefaultFolders.Item(sFilelistID)))
                End If


                ' The folder link always shows the current tutor folder, right-aligned within the
                ' tutor panel and 5 pixels above the bottom of its parent, even when a session
                ' list is being refreshed.
                lnkCurrentTutorFolder.Text = m_oCurrentTutorDirectory.FullName
                lnkCurrentTutorFolder.Location = New Point(pnlTutorControls.Left + pnlTutorControls.Width - lstTutorFiles.Left - lnkCurrentTutorFolder.Width, lnkCurrentTutorFolder.Parent.Height - lnkCurrentTutorFolder.Height - 5)

                ' Reading a folder that is missing throws. The general handler below logs it, and
                ' the list stays cleared.
                Dim infos1 As System.IO.FileInfo() = dirLib.GetFiles()
                Dim directoryInfos As System.IO.DirectoryInfo() = dirLib.GetDirectories()

                ' -1 means no row has matched sSelectItem yet.
                Dim selectedIndex As Integer = -1
                ' Tutor list rows are built in this order: a Playlist row for the tutor root, a
                ' Content Library row, the subfolders, and then the files. Session lists get only
                ' file rows.
                If lst Is lstTutorFiles Then

                    Dim contentLocation = CStr(m_colDefaultFolders.Item(sFilelistID))

                    If System.IO.Directory.Exists(contentLocation) Then
                        Dim contentDirectoryInfo = New System.IO.DirectoryInfo(contentLocation)

                        ' The Playlist row is tagged with the tutor's default folder and drawn
                        ' bold on light green. Its IsPlaylistRoot flag sets it apart from ordinary
                        ' folder rows.
                        Dim contentItem = New ContentLibraryListViewItem() With {
                            .IsContentLibrary = False,
                            .IsPlaylistRoot = True,
                            .Text = LOCAL.Text("SESFILES_SES", "Playlist"),
                            .ForeColor = Color.Black,
                            .BackColor = Color.FromArgb(200, 255, 200),
                            .Font = New Font("Microsoft Sans Serif", 8.0F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                        }

                        ' Sub-items follow the same column order as file rows: size (blank for
                        ' folders), type, last write time and launched-session labels.
                        contentItem.SubItems.Add("")
                        contentItem.Tag = contentDirectoryInfo
                        contentItem.SubItems.Add(LOCAL.Text("SESFILES_SES", "Playlist"))
                        contentItem.SubItems.Add(contentDirectoryInfo.LastWriteTime.ToString())
                        contentItem.SubItems.Add("")

                        If Not lst.Items.Contains(contentItem) Then
                            lst.Items.Add(contentItem)
                        End If
                    End If

                    ' The Content Library row is added only if the content location exists on
                    ' disk. The comparisons in IsContentFile and in the Finally block add a
                    ' trailing backslash to a path before comparing it with this value.
                    Dim maxiLocation = DRM.Common.GetContentLocation()

                    If System.IO.Directory.Exists(maxiLocation) Then
                        Dim maxiDirectoryInfo = New System.IO.DirectoryInfo(maxiLocation)

                        Dim contentItem = New ContentLibraryListViewItem() With {
                            .IsContentLibrary = True,
                            .IsPlaylistRoot = False,
                            .Text = LOCAL.Text("SESFILES_LST_TYPE_CONTENTLIBRARY", "Content Library"),
                            .ForeColor = Color.Black,
                            .BackColor = Color.FromArgb(200, 255, 200),
                            .Font = New Font("Microsoft Sans Serif", 8.0F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                        }

                        contentItem.SubItems.Add("")
                        contentItem.Tag = maxiDirectoryInfo
                        contentItem.SubItems.Add(LOCAL.Text("SESFILES_LST_TYPE_CONTENTLIBRARY", "Content Library"))
                        contentItem.SubItems.Add(maxiDirectoryInfo.LastWriteTime.ToString())
                        contentItem.SubItems.Add("")

                        If Not lst.Items.Contains(contentItem) Then
                            lst.Items.Add(contentItem)
                        End If
                    End If
                    ' One bold row per subfolder. When the loop ends, lstVwItm still refers to the
                    ' last folder row created.
                    For Each tutorInfo In directoryInfos

                        lstVwItm = New ContentLibraryListViewItem With {
                            .IsContentLibrary = False,
                            .IsPlaylistRoot = False,
                            .Text = tutorInfo.Name,
                            .ForeColor = Color.Black,
                            .Font = New Font("Microsoft Sans Serif", 8.0F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                        }

                        lstVwItm.SubItems.Add("")
                        lstVwItm.Tag = tutorInfo
                        lstVwItm.SubItems.Add(LOCAL.Text("SESFILES_LST_TYPE_FOLDER", "File Folder"))
                        lstVwItm.SubItems.Add(tutorInfo.LastWriteTime.ToString())
                        lstVwItm.SubItems.Add("")

                        If Not lst.Items.Contains(lstVwItm) Then
                            lst.Items.Add(lstVwItm)
                        End If
                    Next
                End If

                ' Only the last folder row is compared with sSelectItem, and its index is the
                ' current last index. For example, with folders A, B and C, selecting "C" gives
                ' index 4 (Playlist, Content Library, A, B, C), but selecting "A" matches nothing
                ' here. For session lists lstVwItm is Nothing, so this is skipped.
                If sSelectItem.Length > 0 And Not lstVwItm Is Nothing Then
                    If sSelectItem.Equals(lstVwItm.Text) Then selectedIndex = lst.Items.Count - 1
                End If

                For Each info In infos1
                    ' Skips names starting with "~$". Files inside the content library tree are
                    ' listed only if their extension, compared in lower case, is .mff, .wav, .mp3
                    ' or .wma; files elsewhere are always listed.
                    If Not info.Name.StartsWith("~$") AndAlso (Not IsContentFile(info) Or info.Extension.ToLower.Equals(".mff") Or info.Extension.ToLower.Equals(".wav") Or info.Extension.ToLower.Equals(".mp3") Or info.Extension.ToLower.Equals(".wma")) Then
                        lstVwItm = New ContentLibraryListViewItem With {
                            .Text = info.Name
                        }

                        ' Size is shown in whole kB, and Decimal.Round rounds halves to even. 1536
                        ' bytes gives 1.5, shown as 2 kB; 2560 bytes gives 2.5, shown as 2 kB; 300
                        ' bytes rounds to 0 and is shown as 1 kB.
                        Dim filesize As Decimal = Decimal.Round(CType(info.Length / 1024, Decimal), 0)
                        sType = CStr(IIf(filesize < 1, 1, filesize)) & " kB"
                        ' Left padding to 12 characters lines up the size text to the right within
                        ' the column.
                        sType = sType.PadLeft(12, Chr(32))
                        lstVwItm.SubItems.Add(sType)
                        lstVwItm.Tag = info
                        lstVwItm.SubItems.Add(GetFileDescriptionByExtension(info.Extension))
                        lstVwItm.SubItems.Add(CType(info.LastWriteTime, String))
                        Dim sSessionLabels As String = ""
                        ' The tutor list shows the labels of every session the file is launched
                        ' to, separated by spaces. A session list shows "X" only when the file is
                        ' launched to that same session.
                        If lst Is lstTutorFiles Then 'Get session list from collection
                            GetSessionLabelsStringOfLaunchedFile(info, sSessionLabels)
                        Else
                            If IsFileLaunchedToSessionBySessionID(info, sFilelistID) Then sSessionLabels = "X"
                        End If
                        lstVwItm.SubItems.Add(sSessionLabels)
                        If Not lst.Items.Contains(lstVwItm) Then lst.Items.Add(lstVwItm)

                        ' A matching file row is checked after the folder rows, so it overrides an
                        ' earlier folder match. If several names match, the last one wins.
                        If sSelectItem.Length > 0 AndAlso sSelectItem.Equals(lstVwItm.Text) Then
                            selectedIndex = lst.Items.Count - 1
                        End If
                        lstVwItm = Nothing
                    End If

                Next

                ' If nothing matched, the first row is selected; an empty list selects nothing.
                If selectedIndex = -1 Then
                    If lst.Items.Count > 0 Then lst.Items(0).Selected = True
                Else
                    lst.Items(selectedIndex).Selected = True
                End If

                dirLib = Nothing
                infos1 = Nothing
            End If

            lst = Nothing
        Catch e1 As System.IO.FileNotFoundException
        Catch ex As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        Finally
            ' Runs even after an error. Up is enabled only when the tutor browser is below its
            ' default root and is not at the content library root. With root C:\Tutor,
            ' C:\Tutor\Week1 enables it and C:\Tutor disables it. Without a tutor entry, Up stays
            ' disabled.
            If m_colDefaultFolders.Contains(TUTOR_ID.ToString) Then
                btnDirUp.Enabled = Not m_oCurrentTutorDirectory.FullName.Equals(m_colDefaultFolders.Item(TUTOR_ID.ToString))
                If btnDirUp.Enabled Then
                    Dim s = m_oCurrentTutorDirectory.FullName
                    ' Adds a trailing backslash so the path can be compared with the content
                    ' location, which the comparisons here assume ends in one.
                    If Not s.EndsWith("\") Then
                        s = s + "\"
                    End If

                    btnDirUp.Enabled = Not s.Equals(DRM.Common.GetContentLocation)
                End If
            Else
                btnDirUp.Enabled = False
            End If


            ' Launch is enabled only while m_bSessionFoldersShared is set, whatever the refresh
            ' result.
            btnLaunch.Enabled = m_bSessionFoldersShared
        End Try
    End Sub

    ''' <summary>
    ''' Walks up from the file's folder and compares each ancestor plus "\" with the content
    ''' location. For content location D:\Content\ and file D:\Content\Unit1\a.mp3, Unit1 does not
    ''' match, D:\Content does, and the result is True. The loop stops before the drive root, so the
    ''' root itself is never compared.
    ''' </summary>
    Private Function IsContentFile(ByRef fileInfo As System.IO.FileInfo) As Boolean
        Dim contentLocation = DRM.Common.GetContentLocation
        Dim dirInfo = fileInfo.Directory

        While (dirInfo.Parent IsNot Nothing)
            If contentLocation.Equals(dirInfo.FullName + "\") Then
                Return True
            End If

            dirInfo = dirInfo.Parent
        End While

        Return False
    End Function

    ''' <summary>
    ''' Updates file list listviews sized depending on current size and mode
    ''' </summary>
    ''' <param name="sSelectedID">CollectionID of currently selected list (10000 = tutor, other = session)</param>
    ''' <remarks>Call first if wind resized or changed between full screen and small screen mode 
    ''' Call second with selected list as parameter when switching fileview to allsessions mode </remarks>
    Private Sub UpdateFileListSizes(ByVal sSelectedID As String)
        'Resize and locate listviews
        Dim lstVw As ListView
        Dim iID As Integer
        ' In all-sessions mode the session lists form a grid with three columns and two rows. IDs
        ' 0 to 2 fill the top row, and other IDs go in the second row at column ID minus 3. With a
        ' 900x400 panel each list is 300x200, so ID 4 sits at (300, 200). The tutor list (tag
        ' 10000) is left alone.
        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.DOWN Then 'Show all panels

            pnlSesFiles.Left = xoffset
            pnlSesFiles.Width = Me.ClientRectangle.Width - (2 * xoffset)

            For Each lstVw In m_colFileLists.Values

                If Val(lstVw.Tag) <> 10000 Then
                    lstVw.Visible = True
                    lstVw.Size = New Size(CInt(pnlSesFiles.Width / 3), CInt(pnlSesFiles.Height / 2))
                    iID = CInt(Val(lstVw.Tag))

                    If iID >= 0 And iID < 3 Then
                        lstVw.Left = lstVw.Width * iID
                        lstVw.Top = 0
                    Else
                        lstVw.Left = lstVw.Width * (iID - 3)
                        lstVw.Top = lstVw.Height
                    End If

                    ' In the grid each list is narrow, so its first column takes the full list
                    ' width.
                    lstVw.Columns.Item(0).Width = lstVw.Width
                    lstVw.BringToFront()
                End If
            Next

        Else 'Show only selected panel
            ' Single-session mode: every session list fills the whole panel, but only the one
            ' whose tag equals sSelectedID is visible and brought to the front. The copy buttons
            ' are re-enabled.
            pnlSesFiles.Left = xoffset
            pnlSesFiles.Width = Me.ClientRectangle.Width - (2 * xoffset)
            pnlSesFiles.Visible = True
            btnCopytoSes.Enabled = True
            btnCopytoTutor.Enabled = True

            For Each lstVw In m_colFileLists.Values
                iID = CInt(Val(lstVw.Tag))

                If iID <> TUTOR_ID Then

                    If CType(lstVw.Tag, String) = sSelectedID Then
                        lstVw.Visible = True
                    Else
                        lstVw.Visible = False
                    End If

                    lstVw.Location = New Point(0, 0)
                    lstVw.Size = New Size(pnlSesFiles.Width, pnlSesFiles.Height)

                    If CType(lstVw.Tag, String) = sSelectedID Then
                        lstVw.BringToFront()
                    End If

                    ' Once the form has loaded, the name column takes the width left after columns
                    ' 1 to 4 and a 5-pixel margin. For example, a width of 800 with columns of 80,
                    ' 120, 140 and 100 leaves 355.
                    If m_bFormLoaded Then
                        If CInt(Val(lstVw.Tag)) <> TUTOR_ID Then
                            lstVw.Columns.Item(0).Width = lstVw.Width - lstVw.Columns.Item(1).Width - lstVw.Columns.Item(2).Width - lstVw.Columns.Item(3).Width - lstVw.Columns.Item(4).Width - 5
                        End If
                    End If
                End If
            Next
        End If

        pnlSesFiles.Refresh()
    End Sub ' end of UpdateFileListSizes

    ''' <summary>
    ''' Refreshes session file lists
    ''' </summary>
    ''' <remarks>Triggers session update event</remarks>
    Private Sub RefreshLists()
        ' RefreshSessionFiles is called once with Nothing and then once for each session. The
        ' status message then clears automatically, because the two-argument WriteStatus passes
        ' True.
        RefreshSessionFiles(Nothing)
        Dim oSes As clsSession

        For Each oSes In APPMODEL.Sessions.Values
            RefreshSessionFiles(oSes)
        Next

        WriteStatus(LOCAL.Text("SESFILES_REFRESHED", "Session files refreshed"), False)
    End Sub

    ''' <summary>
    ''' Sets focus to selected session file list and select first item
    ''' </summary>
    ''' <remarks>Used to give keyboard focus, currently disabled by the caller function</remarks>
    Private Sub SetFocusToSelectedFileList()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New SetFocusToSelectedFileList_Delegate(AddressOf SetFocusToSelectedFileList))
            Exit Sub
        End If
        Dim sSelectedID As String = m_sSelectedSesFilelistID
        Dim lstVw As New ListView

        ' An unknown selected ID leaves focus where it is.
        If m_colFileLists.ContainsKey(sSelectedID) Then
            lstVw = DirectCast(m_colFileLists.Item(sSelectedID), ListView)
            btnClose.Focus()
            lstVw.Focus()
        End If
        lstVw = Nothing
    End Sub

    ''' <summary>
    ''' Checks if file has been launched to any session, if is, returns them in sTo
    ''' </summary>
    ''' <param name="fi">FileInfo of file under preview</param>
    ''' <param name="sTo">Sessions where file is launched to (by ref)</param>
    ''' <returns>True if launched, false if not</returns>
    ''' <remarks></remarks>
    Private Function GetSessionLabelsStringOfLaunchedFile(ByVal fi As System.IO.FileInfo, ByRef sTo As String) As Boolean
        ' Appends to whatever sTo already holds, so callers pass an empty string. Sessions A and C
        ' give "A C " with a trailing space. The result is True whenever sTo ends up non-empty.
        Dim oSes As clsSession

        For Each oSes In APPMODEL.Sessions.Values
            If oSes.is_file_launched(fi.FullName) Then sTo &= oSes.Label & " "
        Next

        Return sTo.Length > 0
    End Function

    ''' <summary>
    ''' Checks if file has been launched to target session
    ''' </summary>
    ''' <param name="fi">FileInfo of file under preview</param>
    ''' <param name="sSessionID">SessionID of target session to chech for</param>
    ''' <returns>True if launched, false if not</returns>
    ''' <remarks></remarks>
    Private Function IsFileLaunchedToSessionBySessionID(ByVal fi As System.IO.FileInfo, ByVal sSessionID As String) As Boolean
        Dim oSes As clsSession

        For Each oSes In APPMODEL.Sessions.Values
            ' Matches the session by the text of its ID and returns on the first session that has
            ' the file launched.
            If oSes.ID.ToString.Equals(sSessionID) AndAlso oSes.is_file_launched(fi.FullName) Then Return True
        Next

        Return False
    End Function


    ''' <summary>
    ''' Get session where any file is launched to
    ''' if target session id is given and it is found, (first) one occurance is returned
    ''' in oSes.
    ''' Otherwise returns True if any session has file launched to and by ref session where file
    ''' is launched to.
    ''' </summary>
    ''' <param name="sTargetSesID">SessionID of target session to chech for</param>
    ''' <returns>True if found, false if not</returns>
    ''' <remarks></remarks>
    Private Function IsFilesLaunchedToSession(ByVal sTargetSesID As String, ByRef oSes As clsSession) As Boolean
        ' With a known target ID, oSes is set to that session, and the result says whether it has
        ' files launched from the all-sessions view. Otherwise oSes is the loop variable: on True
        ' it holds the first session with such files, and on False it holds the last session
        ' visited, or is left unchanged if there are no sessions.
        Dim colList As New SortedList
        If APPMODEL.Sessions.ContainsKey(sTargetSesID) Then
            oSes = APPMODEL.Sessions.Item(sTargetSesID)
            Return oSes.GetLaunchedFilesByInitiateView(FileLaunchInitiateView.ALL_SESSIONS).Count > 0
        Else
            For Each oSes In APPMODEL.Sessions.Values
                If oSes.GetLaunchedFilesByInitiateView(FileLaunchInitiateView.ALL_SESSIONS).Count > 0 Then Return True
            Next
        End If

        Return False
    End Function


    ''' <summary>
    ''' Displays text in bottom of the form
    ''' </summary>
    ''' <param name="sText">Text to be displayed</param>
    ''' <param name="bHilight">Display in red</param>
    ''' <remarks></remarks>
    Public Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean)
        ' Messages written through this overload clear automatically.
        WriteStatus(sText, bHilight, True)
    End Sub

    ''' <summary>
    ''' Displays text in bottom of the form
    ''' </summary>
    ''' <param name="sText">Text to be displayed</param>
    ''' <param name="bHilight">Display in red</param>
    ''' <remarks></remarks>
    Public Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)
        ' Returns early during shutdown or closing, and moves itself to the UI thread with its
        ' three arguments in parameter order.
        If APPMODEL.ApplicationShuttingDown Then Return
        If m_bClosing Then Return

        If Me.InvokeRequired Then
            Dim args(2) As Object
            args(0) = sText
            args(1) = bHilight
            args(2) = bClearAutomaticly
            Me.BeginInvoke(New WriteStatus_Delegate(AddressOf WriteStatus), args)
            Exit Sub
        End If

        ' Stopping the timer first means a clear pending from an earlier message does not wipe
        ' this one. Re-enabling it starts a fresh interval.
        tmrStatus.Enabled = False

        If m_bClosing Then Exit Sub
        lblStatus.Text = sText

        If bHilight Then
            lblStatus.ForeColor = Color.Red
        Else
            lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If

        ' An empty text never starts the clear timer, and neither does a call with
        ' bClearAutomaticly False, so such a message stays until it is replaced.
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly Then
                tmrStatus.Enabled = True
            End If
        End If

        ' Refresh repaints the label right away, even if the UI thread stays busy after this call.
        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Shows wait panel with text or hides it 
    ''' </summary>
    ''' <param name="bShow">True = show, False = hide</param>
    ''' <param name="sText">Text (message) to be displayed</param>
    ''' <remarks>Name of this proc kinda confues because hide option does not show anything</remarks>
    Private Sub ShowWaitInfo(ByVal bShow As Boolean, ByVal sText As String)
        ' Hiding only changes visibility; the label text is kept. When shown, the panel is centred
        ' horizontally with its bottom edge at the form's vertical middle. A form of 800x600 with
        ' a panel of 300x100 puts it at (250, 200).
        If APPMODEL.ApplicationShuttingDown Then Return
        If m_bClosing Then Return

        If Me.InvokeRequired Then
            Dim args(1) As Object
            args(0) = bShow
            args(1) = sText
            Me.BeginInvoke(New ShowWaitInfo_Delegate(AddressOf ShowWaitInfo), args)
            Exit Sub
        End If
        If m_bClosing Then Exit Sub

        If bShow Then
            With pnlWait
                .Location = New System.Drawing.Point(CInt(Me.Width / 2 - (.Width / 2)), CInt(Me.Height / 2 - .Height))
                .BackColor = BRAND.APPTEXT_COLOR
            End With

            lblWait.Text = sText & vbCrLf & vbCrLf
        End If

        pnlWait.Visible = bShow

        If bShow Then
            pnlWait.Refresh()
            pnlWait.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Shuts down form within application
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShuttingDownApplication()
        Try
            ' The closing flag is set first so that queued UI updates and status writes return
            ' early while teardown runs.
            m_bClosing = True
            RemoveAllFileWatchers()

            If threadCopyFile IsNot Nothing Then
                If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("Aborting thread" & vbTab & vbTab & " " & threadCopyFile.Name)

                ' Aborting raises ThreadAbortException in the copy thread. Any error during
                ' shutdown is logged and not rethrown.
                threadCopyFile.Abort()
                If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("Aborted thread" & vbTab & vbTab & " " & threadCopyFile.Name)
            End If
        Catch ex As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the file does not exist. If it exists, the user is asked Yes, No or
    ''' Cancel. Yes clears the file's attributes, deletes it and returns True; No and Cancel return
    ''' False. If an exception is logged, the function returns its default value, False.
    ''' </summary>
    Private Function VerifyAndMakeReadyForFileOverwrite(ByVal sFile As String) As Boolean
        Try
            Dim fi As New System.IO.FileInfo(sFile)

            If fi.Exists Then
                Dim ret As System.Windows.Forms.DialogResult

                If (System.IO.File.GetAttributes(fi.FullName) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    'File read only
                    ret = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILE_EXISTS_AND_RO", "File already exists and it is read-only. Overwrite?") & vbCrLf & vbCrLf & LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & fi.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

                    If ret = DialogResult.Yes Then
                        ' The attributes are reset to Normal before deleting because File.Delete
                        ' refuses read-only files.
                        System.IO.File.SetAttributes(fi.FullName, System.IO.FileAttributes.Normal)
                        System.IO.File.Delete(fi.FullName)
                    End If
                Else
                    'File exists normal file
                    ret = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILEEXISTS", "File already exists. Overwrite?") & vbCrLf & vbCrLf & LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & fi.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    If ret = DialogResult.Yes Then
                        System.IO.File.SetAttributes(fi.FullName, System.IO.FileAttributes.Normal)
                        System.IO.File.Delete(fi.FullName)
                    End If
                End If

                Return (ret = DialogResult.Yes)
            Else
                Return True
            End If

        Catch ex As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
        End Try
    End Function

#End Region

#Region "Player commands"
    ''' <summary>
    ''' Sends player open command to student. File location defined as pull.
    ''' This changes routing from the AUDIO PC to the student (tutor audio sent to student)
    ''' </summary>
    ''' <remarks>Used when previewing files and launching files with audio</remarks>
    Private Sub PlayCurrentAudioFileWithOwnPlayer()
        ' Compares the name of the file loaded in the tutor's player with the current audio file's
        ' name, without the folder. If no file is loaded or the names differ, the file is opened
        ' with its full path and an "opening" message is shown. If the same name is already
        ' loaded, playback starts, except for exercise MFF files. m_bPlayerCommandSent is set in
        ' every case.
        Dim bSendPlayerOpen As Boolean

        Dim sTutorPlayerFileName As String = CType(MYWORKSTATION.GetSTMProperty("player/file/fileinfo"), String)

        If sTutorPlayerFileName Is Nothing Then
            bSendPlayerOpen = True
        ElseIf Not sTutorPlayerFileName.Equals(m_oCurrentAudioFile.Name) Then
            bSendPlayerOpen = True
        End If

        m_bPlayerCommandSent = True

        If bSendPlayerOpen Then
            lblPlayerGUI.Text = vbCrLf & vbCrLf & LOCAL.Text("SES_OPENING_FILE", "Opening file, please wait...") & vbCrLf & vbCrLf & m_oCurrentAudioFile.Name
            MySTM.PlayerOpen(m_oCurrentAudioFile.FullName)
        Else
            If Not APPMODEL.IsExerciseMFF(m_oCurrentAudioFile.FullName) Then
                MySTM.PlayerStart()
            End If
        End If
    End Sub

#End Region

#Region "Other"

    ''' <summary>
    ''' Overloaded version of UpdateTarget
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateTarget() As Boolean
        Return UpdateTarget(False)
    End Function

#End Region

End Class
