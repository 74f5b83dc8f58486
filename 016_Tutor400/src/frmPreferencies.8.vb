' Implements the preference dialog's helper routines: publishing the student setup file to a
' shared folder, checking a stream server's version over HTTP, keeping the stream server list view
' and its buttons up to date, laying out collapsible setting panels, validating edited folder
' names, and zipping or deleting log and temporary files. VerifyInputAndCopyStudentUpdateFile
' normalises a folder and requires it to resolve to a UNC path. It then passes the folder to
' CopyStudentUpdateFile, and stores the setting only after the copy succeeds.
' UpdateStreamServersList rebuilds the list through AddStreamServerToList, and each item carries
' its server object in Tag. IsSelectedStreamerSelectedFromListview reads that Tag back so
' UpdateStreamServerConfigurationControls can decide which group boxes to show. Panel collapsing
' relies on each header label's Tag holding its state and its parent's Tag holding the full
' height, and log compression finishes asynchronously in ZippingComplete.
Option Explicit On

Imports System.Net
Imports System.IO
Imports CMCCommon
Imports NCommon
Imports System.Collections.Generic
Imports Gui_Common
Imports NZip

Partial Public Class frmPreferencies

#Region "Public methods"

#Region "Student installation update"

    ''' <summary>
    ''' Copies the source file into the target folder under its own name, creating the folder first
    ''' when it is missing and overwriting any file of the same name there. It returns False after
    ''' showing a warning when the source is missing, the folder cannot be created or the copy
    ''' fails, and True otherwise.
    ''' </summary>
    Private Function CopyStudentUpdateFile(
            ByVal sSourceFullname As String,
            ByVal sTargetPath As String) As Boolean
        Dim oSourceFile As New IO.FileInfo(sSourceFullname)
        ' A missing source returns before the wait message is shown, so this path has nothing to
        ' hide.
        If Not oSourceFile.Exists Then
            APPLOG.WriteLine(Logger.MessageLevel.Errors,
                             "Setup application for students not found.  File: " & sSourceFullname)
            MessageBox.Show(LOCAL.Text("PREFS_DLG_SETUPFILE_ERR_1",
                                       "Setup application for students not found.") & " " &
                            LOCAL.Text("PREFS_DLG_SETUPFILE_ERR_2",
                                       "Cannot update folder.") & vbCrLf & vbCrLf &
                            LOCAL.Text("PREFS_DLG_FILE", "File: ") & " " & sSourceFullname,
                            BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            Return False
        End If

        ' From here on every exit hides the wait message again: the folder-creation catch hides it
        ' explicitly, and the copy step hides it in its Finally block.
        ShowWaitMessage(True, LOCAL.Text("PREFS_COPYING_FILE", "Copying file, please wait..."))

        Dim oTargetPath As New System.IO.DirectoryInfo(sTargetPath)
        'Create target directory if it did not exist
        Try
            If Not oTargetPath.Exists Then
                APPLOG.WriteLine("Update folder does not exist -> Creating it.  Folder: " & sTargetPath)
                oTargetPath.Create()
            End If
        Catch ex As Exception
            ' The Try around folder creation has no Finally, so the wait message is hidden here
            ' before the modal warning appears.
            ShowWaitMessage(False, "")
            MessageBox.Show(LOCAL.Text("PREFS_DLG_FOLDERCREATE_ERR_1",
                                       "Creating folder failed.") & vbCrLf & vbCrLf &
                            ex.Message,
                            BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            Return False
        End Try

        Try
            APPLOG.WriteLine("Copying setup application to folder.  Folder: " & oTargetPath.FullName)
            oSourceFile.CopyTo(
                oTargetPath.FullName & IO.Path.DirectorySeparatorChar & oSourceFile.Name, True)
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("Copying succeeded")
            End If
        Catch ex As Exception
            APPLOG.WriteLine(Logger.MessageLevel.Errors,
                             "Copying setup application to folder failed. ")
            MessageBox.Show(LOCAL.Text("PREFS_DLG_SETUPFILE_ERR_3",
                                       "Copying the student setup application to update folder failed.") & vbCrLf & vbCrLf & ex.Message,
                            BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            Return False
        Finally
            ' Runs for both outcomes, including after the failure dialog has set the False return
            ' value.
            ShowWaitMessage(False, "")
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Checks the input and copy the update file
    ''' </summary>
    ''' <param name="sNewpath"></param>
    ''' <returns>true if newpath is correct and copy succeeded</returns>
    ''' <remarks></remarks>
    Private Function VerifyInputAndCopyStudentUpdateFile(ByVal sNewpath As String) As Boolean

        ' An empty string is rejected silently, with no message, unlike the inaccessible-folder
        ' case below.
        If sNewpath.Length = 0 Then
            Return False
        End If

        Dim sSearchedFilename As String = RegLOCALMACHINE.StudentUpdatePackage
        Dim sUncPath As String = ""

        If Not sNewpath.EndsWith(Path.DirectorySeparatorChar) Then
            sNewpath += Path.DirectorySeparatorChar
        End If

        ' When IsUNCPath reports True it also returns the path to use through sUncPath. That path
        ' may lack a trailing separator, so one is appended again. When it reports False, the user
        ' is warned and nothing is copied or stored.
        If clsAppController.IsUNCPath(sNewpath, sUncPath) Then
            sNewpath = sUncPath
            If Not sNewpath.EndsWith(Path.DirectorySeparatorChar) Then
                sNewpath += Path.DirectorySeparatorChar
            End If
        Else
            APPLOG.WriteLine("Folder was NOT accessible for students ")
            MessageBox.Show(LOCAL.Text("PREFS_DLG_FOLDERACCESS_ERR_1",
                                       "Students does not have access to the given folder!") & vbCrLf &
                            LOCAL.Text("PREFS_DLG_FOLDERACCESS_ERR_2",
                                       "Please select folder from shared network server or make sure that the folder has been shared.") & vbCrLf & vbCrLf &
                            LOCAL.Text("PREFS_DLG_FOLDER", "Folder: ") & " " & sNewpath,
                            BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
            Return False
        End If

        ' The path is saved only when settings are writable; otherwise lnkApplicationException
        ' turns red, but the link still shows the new path and True is returned. When the copy
        ' fails, the function falls through to End Function and returns the Boolean default False;
        ' CopyStudentUpdateFile has already shown the error.
        If CopyStudentUpdateFile(Application.StartupPath & Path.DirectorySeparatorChar & sSearchedFilename, sNewpath) Then
            ' The setting is modifiable
            If APPSETTINGS.WritingPossible Then
                APPSETTINGS.StudentInstallPath = sNewpath
                ShowSettingSucceededStatus()
            Else
                lnkApplicationException.LinkColor = Color.Red
            End If
            lnkStudUpdPathEdit.Text = sNewpath
            ' Tag keeps the same normalised path as the visible text.
            lnkStudUpdPathEdit.Tag = sNewpath
            APPLOG.WriteLine("StudentInstallPath changed:   " & sNewpath)
            Return True
        End If

    End Function

#End Region

#Region "VLC Connection test"

    ''' <summary>
    ''' Sends an HTTP GET to a fixed path on the given host and reads a plain-text body of "name
    ''' version" lines. It returns True only when the first line whose name field matches the
    ''' expected tag carries a version of at least 3.0.2. A request failure, a status other than 200
    ''' or no matching line all give False. strIP is placed directly into the URL, so it is used as
    ''' the host part.
    ''' </summary>
    Public Shared Function IsStreamServerVLCCompatible(ByRef strIP As String) As Boolean

        Dim oReq As System.Net.HttpWebRequest
        oReq = WebRequest.Create("http://" & strIP & "/pridelio-version-info")
        oReq.Method = "GET"

        Dim oResponse As System.Net.HttpWebResponse
        Try
            ' GetResponse throws a WebException for connection errors and for error status codes;
            ' every exception is turned into False here.
            oResponse = DirectCast(oReq.GetResponse(), System.Net.HttpWebResponse)
        Catch ex As Exception
            Return False
        End Try

        If oResponse Is Nothing Then
            Return False
        End If

        ' Catches success codes other than 200 that GetResponse does not throw for; the response
        ' is closed before returning.
        If Not oResponse.StatusCode = 200 Then
            oResponse.Close()
            Return False
        End If

        ' The reader, the stream and the response are all closed once the body has been read,
        ' which releases the connection before parsing starts.
        Dim oStream As Stream = oResponse.GetResponseStream()
        Dim oStreamReader As New StreamReader(oStream)
        Dim strResult As String = oStreamReader.ReadToEnd()
        oStreamReader.Close()
        oStream.Close()

        oResponse.Close()

        ' Lines are split on line feed only, and each line is then split on single spaces.
        Dim astrVersionInfo As String() = strResult.Split(New String() {vbLf}, StringSplitOptions.None)
        Dim astrLine As String
        For Each astrLine In astrVersionInfo
            Dim astrFields As String() = astrLine.Split(New String() {" "}, StringSplitOptions.None)
            ' Only lines with exactly two fields are considered: "Name 3.1.0" passes, while "Name
            ' 3.1.0 beta" has three fields and is skipped.
            If astrFields.Length <> 2 Then
                Continue For
            End If
            If Not (astrFields(0) = "Videolive") Then
                Continue For
            End If
            ' The first matching line decides the result at once, and any later lines are ignored.
            Dim verVLC As New System.Version(astrFields(1))
            Dim verRequired As New System.Version("3.0.2")
            ' System.Version compares each component as a number, so "3.0.10" passes against 3.0.2
            ' even though it would sort lower as a string, while "2.9" fails.
            Return verVLC >= verRequired

        Next

        Return False

    End Function

#End Region

#Region "Add / remove Stream server"

    ''' <summary>
    ''' Adds new screen stream server into the server list and add server object into ListViewItem.
    ''' </summary>
    ''' <param name="oServer">Object reference of the server to be added to the list</param>
    ''' <remarks></remarks>
    Private Sub AddStreamServerToList(ByVal oServer As CMCCommon.StreamerServer)

        ' Builds one row for the server, with the IP in the first column and a status text in the
        ' second.
        Dim item As New ListViewItem
        Dim statusSubItem As New ListViewItem.ListViewSubItem

        item.Text = CStr(oServer.Server(Streamer.Properties.Computer_IP))

        If lstStreamers.Items.Contains(item) Then Return

        ' ServerResponding is checked first. A server that does not respond shows "No response"
        ' whatever its IsConnected flag says. A responding, connected server shows "Connected" in
        ' black, and a responding but unconnected server shows "No connection" in gray.
        If CBool(oServer.Server(Streamer.Properties.ServerResponding)) Then

            If CBool(oServer.Server(Streamer.Properties.IsConnected)) Then

                statusSubItem.Text = LOCAL.Text("PREFS_LST_CONNECTED", "Connected")
                item.ForeColor = Color.Black

            Else ' not connected

                statusSubItem.Text = LOCAL.Text("PREFS_LST_NOT_CONNECTED", "No connection")
                item.ForeColor = Color.Gray

            End If

        Else ' no response

            statusSubItem.Text = LOCAL.Text("PREFS_LST_NORESPONSE", "No response")
            item.ForeColor = Color.Gray

        End If

        item.SubItems.Add(statusSubItem)
        ' IsSelectedStreamerSelectedFromListview later casts this Tag back to StreamerServer to
        ' compare IPs.
        item.Tag = oServer 'add object to corresponding listitem

        lstStreamers.Items.Add(item)
        lstStreamers.Refresh()

        ' Every add hides the wait message and re-evaluates the buttons, so the button states
        ' follow the current item count.
        ShowWaitMessage(False, "")
        EnableStreamerButtons(True)

    End Sub

    ''' <summary>
    ''' Refills the list with the alive screen stream servers and selects the current video stream server.
    ''' </summary>
    ''' <returns>True if there is one ore more stream servers found.</returns>
    ''' <remarks></remarks>
    Public Function UpdateStreamServersList() As Boolean

        Dim oServer As CMCCommon.StreamerServer
        ' Stays -1 when the current video stream server is not among the listed items.
        Dim iSelectedIndex As Integer = -1

        ' Remove all current screen stream servers from the listview
        lstStreamers.Items.Clear()

        If APPMODEL.AliveStreamServers.Count > 0 Then
            For Each oServer In APPMODEL.AliveStreamServers.Values
                ' Check whether local stream server should be added to list.
                ' (New stations added to the network won't add local streamer to list if omitted)
                Dim bAdd As Boolean = True
                ' Servers carrying the LocalStreamer key are listed only when LocalStreamerEnabled
                ' is set; every other alive server is always listed.
                If oServer.Server.ContainsKey(Streamer.Properties.LocalStreamer) Then
                    bAdd = APPMODEL.LocalStreamerEnabled
                End If
                If bAdd Then
                    AddStreamServerToList(oServer)

                    ' Selected stream server?
                    If APPMODEL.VideoStreamServer IsNot Nothing AndAlso _
                            APPMODEL.VideoStreamServer.Server(Streamer.Properties.Computer_IP).Equals( _
                                oServer.Server(Streamer.Properties.Computer_IP)) Then
                        lblSelectedStreamer.Text = CStr(oServer.Server(Streamer.Properties.Computer_IP))
                        ' The current server is the last item because AddStreamServerToList
                        ' appends, so its index is Count - 1 right after the add.
                        iSelectedIndex = lstStreamers.Items.Count - 1
                    End If
                Else
                    APPLOG.WriteLine("Local streamer discarded     Server: " & _
                                     CStr(oServer.Server(Streamer.Properties.Computer_IP)))
                End If
            Next

            ' The current server is both selected and drawn in red. Otherwise the first item is
            ' selected without highlighting, and an empty list leaves nothing selected.
            If iSelectedIndex > -1 Then
                lstStreamers.Items(iSelectedIndex).Selected = True
                lstStreamers.Items(iSelectedIndex).ForeColor = Color.Red
            ElseIf lstStreamers.Items.Count > 0 Then
                lstStreamers.Items(0).Selected = True
            End If

        End If

        lstStreamers.Refresh()
        ' Runs after the selection is made, so the visibility of the configuration group boxes
        ' matches the selected item.
        UpdateStreamServerConfigurationControls()

        ' The result counts the model's alive servers, not the listed items, so it is True even
        ' when every server was filtered out as a local streamer.
        Return (APPMODEL.AliveStreamServers.Count > 0)

    End Function

    ''' <summary>
    ''' Each button needs bEnable plus its own count condition. Add stays enabled only while the
    ''' item count is below the licensed count, so a licence of 2 with 2 listed servers disables it.
    ''' Remove is also disabled while the local video server is selected. Because And does not
    ''' short-circuit, IsLocalVideoServerSelected is evaluated even when bEnable is False.
    ''' </summary>
    Private Sub EnableStreamerButtons(ByVal bEnable As Boolean)
        btnStreamersRefresh.Enabled = bEnable And lstStreamers.Items.Count > 0
        btnStreamServerAdd.Enabled = bEnable And lstStreamers.Items.Count < APPMODEL.VideoStreamServerLicensedCount
        btnStreamServerRemove.Enabled = bEnable And lstStreamers.Items.Count > 0 And Not clsAppController.IsLocalVideoServerSelected()
        btnStreamServerSelect.Enabled = bEnable And lstStreamers.Items.Count > 0
        btnStreamServerEdit.Enabled = bEnable And lstStreamers.Items.Count > 0
    End Sub

#End Region

    ''' <summary>
    ''' Checks whether selected streamer is also the active video streamer and shows or hides the streamer specific configuration on the preference window.
    ''' </summary>
    ''' <remarks>All video server controls are visible if the selected video server is also the current streamer else they are not visible.</remarks>
    Public Sub UpdateStreamServerConfigurationControls()
        ' When the active server is the one selected, a non-local server shows the five settings
        ' group boxes, while a local one shows only the video card configuration button. Any other
        ' selection hides all six controls.
        If IsSelectedStreamerSelectedFromListview(lstStreamers) Then
            Dim bIsLocalStreamer As Boolean = clsAppController.IsLocalVideoServerSelected()
            gbStreamRate.Visible = Not bIsLocalStreamer
            gbNorm.Visible = Not bIsLocalStreamer
            gbVideoInput.Visible = Not bIsLocalStreamer
            gbDeinterlace.Visible = Not bIsLocalStreamer
            gbVideoSize.Visible = Not bIsLocalStreamer
            btnVideoCardConfig.Visible = bIsLocalStreamer
        Else
            gbStreamRate.Visible = False
            gbNorm.Visible = False
            gbVideoInput.Visible = False
            gbDeinterlace.Visible = False
            gbVideoSize.Visible = False
            btnVideoCardConfig.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when exactly one item is selected, the model has alive servers and a
    ''' current video stream server, and the selected item's Tag server has the same Computer_IP as
    ''' the current server, compared with Equals.
    ''' </summary>
    Private Function IsSelectedStreamerSelectedFromListview(ByVal lst As ListView) As Boolean

        ' Return False if no item is selected
        If lst.SelectedItems.Count = 0 OrElse lst.SelectedItems.Count > 1 Then
            Return False
        End If

        ' check if video streamer is defined
        If APPMODEL.AliveStreamServers.Count = 0 Then
            Return False
        End If
        If APPMODEL.VideoStreamServer Is Nothing Then
            Return False
        End If

        Dim oStreamer As New CMCCommon.StreamerServer
        ' The new instance created above is replaced at once by the item's Tag; a Tag of any other
        ' type makes CType throw.
        oStreamer = CType(lst.SelectedItems(0).Tag, StreamerServer)

        If Not APPMODEL.VideoStreamServer.Server(Streamer.Properties.Computer_IP).Equals( _
            oStreamer.Server(Streamer.Properties.Computer_IP)) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rises confirmation if chosen streamer is in use and determines what is allowed to do with it.
    ''' </summary>
    ''' <returns>True if streamer change is allowed, false otherwise.</returns>
    ''' <remarks>Streamer change might have an impact on current and saved sessions, which is handled here.</remarks>
    Private Function ConfirmStreamerChange() As Boolean

        Dim bStreamIsInUse As Boolean
        Dim bStreamIsOngoing As Boolean
        Dim strStreamingUserid As String

        strStreamingUserid = ""
        ' Streaming on this workstation counts as ongoing, and the session scan below is then
        ' skipped.
        If (MYWORKSTATION.is_video_streaming(strStreamingUserid)) Then
            bStreamIsInUse = True
            bStreamIsOngoing = True
        End If

        ' A session that is streaming marks the stream as ongoing. A session whose audio source is
        ' the video stream marks it only as in use. Either match ends the scan.
        If (Not bStreamIsInUse) Then
            For Each oSession As clsSession In APPMODEL.Sessions.Values
                If (oSession.is_video_streaming) Then
                    bStreamIsInUse = True
                    bStreamIsOngoing = True
                    Exit For
                ElseIf oSession.AudioSource IsNot Nothing Then
                    If oSession.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM) Then
                        bStreamIsInUse = True
                        Exit For
                    End If
                End If
            Next
        End If

        ' Ongoing streaming blocks the change without offering a choice. Mere use as an audio
        ' source asks the user, and only Yes proceeds, because No and Cancel both return False.
        If bStreamIsInUse Then
            If bStreamIsOngoing Then
                MessageBox.Show(LOCAL.Text("PREFS_DLG_STREAMERCHANGE_NOCANDO",
                                           "Video streamer settings cannot be done while video streaming is on. Please end ongoing video streamings before changing streamer settings."),
                                Me.Text,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
                Return False
            Else
                If MessageBox.Show(LOCAL.Text("PREFS_DLG_STREAMERCHANGE_WARNING",
                                              "Some of the sessions has current video stream server selected as a media source. Media sources of those sessions should be reset after streamer setting changes!") & vbCrLf & vbCrLf &
                                   LOCAL.Text("PREFS_DLG_STREAMERCHANGE_CONT",
                                              "Continue changing the video stream server setting?"),
                                   Me.Text,
                                   MessageBoxButtons.YesNoCancel,
                                   MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                    ' After Yes, each session using the video stream as its audio source gets the
                    ' None source selected in its activity view's media source combo box, not on
                    ' the session object directly.
                    For Each oSession As clsSession In APPMODEL.Sessions.Values
                        If oSession.AudioSource IsNot Nothing Then
                            If oSession.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM) Then
                                Dim newaudiosource As clsAudioSource = DirectCast(AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString), clsAudioSource)
                                oSession.Controller.ActivityView.cboxMediaSources.SelectedItem = newaudiosource
                            End If
                        End If
                    Next
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Asks confirmation in stream server removing.
    ''' </summary>
    ''' <param name="serverName">The name of the server as tring to be used in the confirmation.</param>
    ''' <returns>True if user want to remove the server, false otherwise. </returns>
    ''' <remarks></remarks>
    Private Function ConfirmStreamerRemove(ByVal serverName As String) As Boolean

        ' Only a Yes answer returns True; closing the box any other way counts as No.
        Return MessageBox.Show(LOCAL.Text("PREFS_DLG_REMOVE_STREAMER",
                                          "Are you sure you want to remove Video stream server from the list?") & vbCrLf & vbCrLf & serverName,
                               Me.Text,
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Question).Equals(DialogResult.Yes)
    End Function

#End Region

#Region "Preference item urls"

    ''' <summary>
    ''' Maps the tab ID to its button and reuses the click handler, so opening a tab from code goes
    ''' through the same path as a user click. Unknown values fall back to the Tutor tab.
    ''' </summary>
    Public Sub OpenPreferenceTab(ByVal iTabID As TabID)
        Select Case iTabID
            Case TabID.Tutor : TabButton_Click(btnTutor)
            Case TabID.Login : TabButton_Click(btnLogin)
            Case TabID.Settings : TabButton_Click(btnSettings)
            Case TabID.LiveStream : TabButton_Click(btnLiveStream)
            Case TabID.System : TabButton_Click(btnSystem)
            Case Else
                TabButton_Click(btnTutor)
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Shows system configuration open past.  
    ''' </summary>
    ''' <param name="sTitleText">Title text for the dialog.  Closely relates to opened system settings page.</param>
    ''' <returns>Dialog result to tell if user chosed to open system settings.</returns>
    ''' <remarks></remarks>
    Private Function ShowOpenSystemConfigDialog(ByVal sTitleText As String) As DialogResult

        ' Shows a modal dialog and returns the DialogResult it closed with. The caller decides
        ' whether to open anything; this method only asks.
        Dim dlgOpenSystemConfig As New VistaDialog()
        With dlgOpenSystemConfig
            .Title.Text = sTitleText
            .Info.Text = LOCAL.Text("PREFS_DLG_SYSCONF_1", "You may change system configuration settings, if you have the administrator privileges to this PC.") & vbCrLf & vbCrLf & _
                LOCAL.Text("PREFS_DLG_SYSCONF_2", "Note that Tutor application must be shut down and restarted to apply new settings.") & vbCrLf & vbCrLf & _
                LOCAL.Text("PREFS_DLG_SYSCONF_3", "Do you want to open system configuration application now?")
            .Text = LOCAL.Text("PREFS_DLG_SYSCONF_CAPTION", "System configuration")
            ' Bitmap.FromHicon turns the system shield icon's handle into an image for the picture
            ' box.
            .picIcon.Image = DirectCast(Drawing.Bitmap.FromHicon(SystemIcons.Shield.Handle), Image)
            .Info.Height = 100
            .btnCancel.Text = LOCAL.Text("PREFS_BTN_CANCEL", "Cancel")
            .btnOK.Text = LOCAL.Text("PREFS_BTN_OK", "OK")
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()

        End With
        Return dlgOpenSystemConfig.DialogResult

    End Function

#Region "Basic style settings"

    ''' <summary>
    ''' tmrStatus is disabled first, so a timer started by an earlier call does not keep running
    ''' into this message. It is restarted only when the text is not empty and bClearAutomaticly is
    ''' True. Highlighted text is red, and other text uses the brand line colour. Refresh repaints
    ''' at once, so the text shows even if blocking work follows.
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
            End If
        End If
        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Green-path status used after a setting is stored; it asks for automatic clearing and no
    ''' highlight.
    ''' </summary>
    Private Sub ShowSettingSucceededStatus()
        WriteStatus(LOCAL.Text("PREFS_STATUS_SETTING_SAVED", "Setting saved"), False, True)
    End Sub

    ''' <summary>
    ''' Each header's Tag is set to EXPANDED first, so UpdatePanelHeight's toggle turns every panel
    ''' collapsed. ExpandAllSettingPanels does the reverse. Focus then moves to pnlExpandCollapse,
    ''' away from the last label that UpdatePanelHeight focused.
    ''' </summary>
    Private Sub CollapseAllSettingPanels()
        For Each oControl As Control In ExpandControls
            oControl.Tag = EXPANDED
            UpdatePanelHeight(oControl)
        Next
        UpdateSettingPanels()
        pnlExpandCollapse.Focus()
    End Sub

    Private Sub ExpandAllSettingPanels()
        For Each oControl As Control In ExpandControls
            oControl.Tag = COLLAPSED
            UpdatePanelHeight(oControl)
        Next
        UpdateSettingPanels()
        pnlExpandCollapse.Focus()
    End Sub

    ''' <summary>
    ''' Restacks the panels in a fixed order, each at x 0 and at the previous panel's bottom;
    ''' pnlActivity anchors the chain and is not moved. For example, pnlActivity at Top 0 with
    ''' Height 40 and pnlAudio with Height 25 put pnlAudio at 40 and pnlFolders at 65.
    ''' </summary>
    Private Sub UpdateSettingPanels()
        pnlAudio.Location = New Point(0, pnlActivity.Top + pnlActivity.Height)
        pnlFolders.Location = New Point(0, pnlAudio.Top + pnlAudio.Height)
        pnlInternet.Location = New Point(0, pnlFolders.Top + pnlFolders.Height)
        pnlScreenTransfer.Location = New Point(0, pnlInternet.Top + pnlInternet.Height)
        pnlTTS.Location = New Point(0, pnlScreenTransfer.Top + pnlScreenTransfer.Height)
        pnlThumbNail.Location = New Point(0, pnlTTS.Top + pnlTTS.Height)
        pnlView.Location = New Point(0, pnlThumbNail.Top + pnlThumbNail.Height)
        pnlWlan.Location = New Point(0, pnlView.Top + pnlView.Height)
    End Sub

    ''' <summary>
    ''' sender must be a Label, or DirectCast throws. Its Tag holds the panel state, and its
    ''' Parent's Tag holds the expanded height as text read by Val. Collapsing cuts the parent to
    ''' the label's bottom, so a label at Top 4 with Height 20 leaves a 24-pixel header. Sibling
    ''' panels are not moved; callers follow with UpdateSettingPanels.
    ''' </summary>
    Private Sub UpdatePanelHeight(ByVal sender As Object)
        Dim lbl As New Label
        lbl = DirectCast(sender, Label)
        ' Any Tag value other than COLLAPSED takes the collapse branch.
        If CInt(Val(lbl.Tag)) = COLLAPSED Then
            lbl.Parent.Height = CInt(Val(lbl.Parent.Tag))
            lbl.Text = lbl.Text.Replace("+", "-")
            lbl.Tag = EXPANDED

            ToolTip1.SetToolTip(lbl, LOCAL.Text("PREFS_TTIP_COLLAPSE", "Click to collapse"))
            lbl.Parent.BackColor = Me.BackColor
            lbl.BackColor = Me.BackColor
        Else
            lbl.Parent.Height = lbl.Top + lbl.Height
            lbl.Text = lbl.Text.Replace("-", "+")
            lbl.Tag = COLLAPSED
            ToolTip1.SetToolTip(lbl, LOCAL.Text("PREFS_TTIP_EXPAND", "Click to expand"))
            lbl.Parent.BackColor = pnlTutor.BackColor
            lbl.BackColor = pnlTutor.BackColor
        End If
        lbl.Focus()
    End Sub

#End Region

#Region "Editing folder names"

    ''' <summary>
    ''' Accepts paths starting with "\\", paths from the root where "/" separates the folders (Mono on
    ''' Linux), or paths having exactly one colon after a single character. For
    ''' example, "C:\Data" is accepted, while "Data" and "C:\a:b" are rejected. Only rejections show
    ''' a message.
    ''' </summary>
    Private Function IsDirectoryString(ByVal sPath As String) As Boolean

        Dim astrRoot() As String

        'Check if network path, or a rooted path where "/" separates the folders
        If sPath.StartsWith("\\") OrElse (IO.Path.DirectorySeparatorChar = "/"c AndAlso sPath.StartsWith("/")) Then
            Return True

            'Check if valid local path
        Else
            ' Splitting "CD:\x" on the colon gives a two-character first part, so it is rejected.
            ' The part after the colon is not examined, so "C:" on its own passes.
            astrRoot = sPath.Split(CChar(":"))
            If astrRoot.Length.Equals(2) AndAlso astrRoot(0).Length = 1 Then
                Return True
            Else
                MessageBox.Show(LOCAL.Text("PREFS_DLG_EDIT_CANCELED", "Editing folder name canceled.") & " " & _
                                LOCAL.Text("PREFS_DLG_FOLDERNAME_ERR", "Given folder is not an acceptable folder name.") & vbCrLf & vbCrLf & _
                                LOCAL.Text("FOLDER", "Folder:") & " " & sPath, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                                MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' True lets the caller proceed, and blank or whitespace-only input returns True without any
    ''' check. Invalid characters and unacceptable directory strings set m_bOpenDenied. An unchanged
    ''' name, compared case-insensitively so "c:\data" matches "C:\Data", returns False without
    ''' setting the flag or showing a message. IsDirectoryString gets the trimmed text, while the
    ''' comparison uses the untrimmed text.
    ''' </summary>
    Private Function VerifyDirectoryInputString( _
            ByVal sNewText As String, _
            ByVal sOldText As String) As Boolean

        If sNewText.Trim.Length > 0 Then

            If IsInvalidPathChars(sNewText, True) Then
                m_bOpenDenied = True
                Return False

            ElseIf sNewText.ToUpperInvariant.Equals(sOldText.ToUpperInvariant, StringComparison.InvariantCulture) Then
                Return False

            ElseIf Not IsDirectoryString(sNewText.Trim) Then
                m_bOpenDenied = True
                Return False

            End If

        End If
        Return True

    End Function

    ''' <summary>
    ''' Hides the sender control and shows a new InputCtrl in the same parent at the sender's
    ''' location, with the given size and initial text. It subscribes txtInputCtrl_InputAccepted and
    ''' sets m_bInputCtrlOpen. Each call creates a fresh control and handler.
    ''' </summary>
    Private Sub ShowTextInputControl(ByVal senderCtrl As Control, ByVal size As System.Drawing.Size, ByVal text As String)

        Dim txtInput As New TxtInput.InputCtrl()

        senderCtrl.Visible = False
        txtInput.ApplyButtonTooltip = LOCAL.Text("PREFS_BTN_APPLY", "Apply")
        txtInput.CancelButtonTooltip = LOCAL.Text("PREFS_BTN_CANCEL", "Cancel")
        txtInput.Show(senderCtrl.Parent, senderCtrl, senderCtrl.Location, size, text)
        txtInput.BringToFront()
        AddHandler txtInput.InputAccepted, AddressOf txtInputCtrl_InputAccepted
        m_bInputCtrlOpen = True

    End Sub

    ''' <summary>
    ''' Counterpart of ShowTextInputControl: it disposes the control and clears m_bInputCtrlOpen.
    ''' </summary>
    Private Sub CloseTextInputControl(ByVal ctrl As TxtInput.InputCtrl)

        ctrl.Dispose()
        m_bInputCtrlOpen = False

    End Sub

#End Region

#Region "Compressing and removing system log files"

    ''' <summary>
    ''' Returns False without setting exceptionmsg when the source folder is missing. An existing
    ''' target file is deleted first, and IO or access errors are reported through exceptionmsg.
    ''' True only means zipping has started; the outcome arrives later in ZippingComplete.
    ''' </summary>
    Private Function CompressDirectoryFiles(ByVal sourcedir As DirectoryInfo, _
                                            ByVal targetfilefullname As String, _
                                            ByRef exceptionmsg As String) As Boolean

        If Not sourcedir.Exists Then
            Return False
        End If

        Dim oTargetFile As IO.FileInfo
        oTargetFile = New IO.FileInfo(targetfilefullname)
        If oTargetFile.Exists Then

            Try
                oTargetFile.Delete()

            Catch ex1 As IO.IOException
                exceptionmsg = ex1.Message
                Return False

            Catch ex2 As UnauthorizedAccessException
                exceptionmsg = ex2.Message
                Return False

            End Try

        End If

        Try

            Dim oCZip As CZip
            Dim SheredFolders As String() = {sourcedir.FullName}
            ' Passing "" as sBasePath so that it compress whole sourcepath
            oCZip = New CZip(oTargetFile.FullName, "", SheredFolders, AddressOf ZippingComplete)
            ' AsyncZip returns before the archive is written, so the method returns True while
            ' zipping is still running.
            oCZip.AsyncZip()
            Return True

        Catch ex3 As Exception
            ' OwnExceptionHandling is set before LogException, and the message is also handed back
            ' to the caller.
            APPMODEL.OwnExceptionHandling = True
            LogException(ex3)
            exceptionmsg = ex3.Message
            Return False

        End Try

    End Function

    ''' <summary>
    ''' CloseWaitMessage runs for both outcomes. On success, the folder is everything before the
    ''' last separator of m_sZipFileFullname, and it is passed to clsProcessStarter. On failure, a
    ''' dialog names the TError value and a highlighted status is written with automatic clearing.
    ''' </summary>
    Private Sub ZippingComplete(ByVal err As TError, ByVal filename As String)

        CloseWaitMessage(True)
        If err.Equals(TError.SUCCESS) Then
            ' For example, "D:\logs\sys.zip" gives "D:\logs".
            Dim sFolder As String = m_sZipFileFullname.Substring(0, m_sZipFileFullname.LastIndexOf(Path.DirectorySeparatorChar))
            Dim oProcessStarter As New clsProcessStarter(sFolder)
        Else
            MessageBox.Show(LOCAL.Text("PREFS_DLG_COMP_FAILED", "Compressing system log files failed") & vbCrLf & vbCrLf & err.ToString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            WriteStatus(LOCAL.Text("PREFS_STATUS_COMP_FAILED", "Compressing files failed"), True, True)

        End If

    End Sub

    ''' <summary>
    ''' Makes three passes over the user's temp folder: StudentTrack files, prefixed directories,
    ''' then prefixed files in the temp root. Each failure is logged and does not stop the remaining
    ''' passes.
    ''' </summary>
    Private Sub RemoveTutorplayerTemporaryFiles()

        Dim sTempPath As String = Path.GetTempPath()

        ' Delete all StudentTrack* files in temporary path.
        DeleteFilesInFolder(sTempPath, "StudentTrack*.*")

        ' Delete temporary pridelio * directories, except Pridelio Corporation directory.
        Dim oTempDir As New DirectoryInfo(sTempPath)
        Dim oTempPridelioDirs As DirectoryInfo()
        ' Windows file name matching is case-insensitive, so this catches every casing of the
        ' prefix, and the name test below ignores case as well.
        oTempPridelioDirs = oTempDir.GetDirectories("pridelio*")

        For Each oTempPridelioDir As DirectoryInfo In oTempPridelioDirs
            ' Directories whose names start with "pridelio " followed by a space are kept, ignoring
            ' case. Every other pridelio* directory is emptied and removed.
            If Not oTempPridelioDir.Name.StartsWith("pridelio ", StringComparison.InvariantCultureIgnoreCase) Then
                ' Files are removed first because DirectoryInfo.Delete without the recursive flag
                ' fails on a non-empty directory. Subfolders are not emptied, so a directory with
                ' subfolders or with undeletable files stays, and the IOException is logged.
                DeleteFilesInFolder(oTempPridelioDir.FullName, "*.*")
                Try

                    oTempPridelioDir.Delete()
                    APPLOG.WriteLine("Tutorplayer temporary folder removed: " & oTempPridelioDir.FullName)

                Catch ex1 As IOException
                    APPLOG.WriteLine("Tutorplayer temporary folder removing failed: " & oTempPridelioDir.FullName & _
                                     "  Exception: " & ex1.Message)

                Catch ex2 As UnauthorizedAccessException
                    APPLOG.WriteLine("Tutorplayer temporary folder removing failed: " & oTempPridelioDir.FullName & _
                                     "  Exception: " & ex2.Message)
                End Try
            End If
        Next

        ' Delete Pridelio*.* files in Pridelio Corporation folder
        DeleteFilesInFolder(oTempDir.FullName, "Pridelio*.*")

    End Sub

    ''' <summary>
    ''' A missing folder returns silently. The pattern matches the top level only. Each file is set
    ''' to Normal first, because deleting a read-only file throws UnauthorizedAccessException. IO
    ''' and access failures are logged per file, and the loop continues.
    ''' </summary>
    Private Sub DeleteFilesInFolder(ByVal path As String, ByVal pattern As String)

        Dim oFolder As New IO.DirectoryInfo(path)
        If Not oFolder.Exists Then
            Return
        End If

        ' GetFiles returns an array snapshot, so deleting files does not disturb the loop.
        Dim oFiles As FileInfo() = oFolder.GetFiles(pattern)
        For Each file As FileInfo In oFiles
            Try
                IO.File.SetAttributes(file.FullName, FileAttributes.Normal)
                file.Delete()
                APPLOG.WriteLine("File removed: " & file.FullName)

            Catch ex1 As IOException
                APPLOG.WriteLine("File removing failed: " & file.FullName & _
                                 "  Exception: " & ex1.Message)

            Catch ex2 As UnauthorizedAccessException
                APPLOG.WriteLine("File removing failed: " & file.FullName & _
                                 "  Exception: " & ex2.Message)
            End Try
        Next

    End Sub

#End Region

End Class
