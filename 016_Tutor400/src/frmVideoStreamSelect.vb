' Implements a dialog where the tutor picks the video stream source for the active session or for
' all students: a new or running live stream, or a stored stream or file on the stream server.
' Load lays out the controls, covers the form with a wait label and asks MySTM for the stream
' servers. ServerInfoChanged then fills the source combo and stream list, chooses a source index
' and removes the wait label. Setting the combo index runs cboSource_SelectedIndexChanged, which
' switches panels and sizes the form. OK writes the built hashtable into the target's
' SelectedVideoStream. Target must be set before Load, because CultureChanged reads its type.
Option Strict Off

Imports System.Net.Sockets
Imports CmdButton.CmdButton
Imports CMCCommon

Public Class frmVideoStreamSelect
    Inherits System.Windows.Forms.Form
    Private WithEvents btnOK As New CmdButton.CmdButton
    Private WithEvents btnCancel As New CmdButton.CmdButton
    Private WithEvents btnRefresh As New CmdButton.CmdButton
    Private WithEvents btnRename As New CmdButton.CmdButton

    ''' <summary>
    ''' Name proposed for a new live stream. ServerInfoChanged seeds it from the stored StreamGuid
    ''' and Rename replaces it; when it is empty, a timestamped name from GetUniqueStreamName is
    ''' shown instead.
    ''' </summary>
    Private m_sLiveStreamName As String
    ''' <summary>
    ''' Only the runtime type of this object is used: it is compared with APPMODEL.ActiveSession and
    ''' APPMODEL to choose whose SelectedVideoStream is read and written. A target of any other type
    ''' is neither read nor written.
    ''' </summary>
    Private m_oTarget As Object
    ''' <summary>
    ''' Hashtable that OK assigns to the target. FillStreamsList sets it to the server's live entry,
    ''' and choosing a list item on OK replaces it with that item's Tag.
    ''' </summary>
    Private m_CurrentStreamHash As New Hashtable
    ''' <summary>
    ''' True while the form is resized by code, so the Resize handler leaves the button and panel
    ''' layout alone.
    ''' </summary>
    Private m_bChangingStream As Boolean
    ''' <summary>
    ''' Source index to select after a server report: 0 for live, 1 for a stored stream or file.
    ''' </summary>
    Private m_iCurIndex As Integer = 0
    ''' <summary>
    ''' Set by Refresh, so later server reports keep the user's chosen source instead of the stored
    ''' one.
    ''' </summary>
    Private m_bRefreshed As Boolean
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Events handling "
    Private Sub frmVideoStreamSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BackColor = BRAND.APPBG_COLOR
        Text = LOCAL.Text("VSTREAM_TITLE", "Video stream selection")
        Icon = APPVIEW.Icon
        'Buttons
        With btnOK
            Controls.Add(btnOK)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
        End With
        With btnCancel
            Controls.Add(btnCancel)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
        End With
        With btnRefresh
            Controls.Add(btnRefresh)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
        End With
        'Source selection
        lblSelectType.Location = New Point(15, 15)
        ' Controls are stacked top to bottom, each placed from the previous control's Top plus
        ' Height, so moving one shifts all that follow it.
        cboSource.Location = New Point(lblSelectType.Left, lblSelectType.Top + lblSelectType.Height)
        pnlLiveStream.Location = New Point(cboSource.Left, cboSource.Top + cboSource.Height + 10)
        'Live stream panel
        lblSelectedStreamCaption.Location = New Point(0, 10)
        lblSelectedStream.Location = New Point(lblSelectedStreamCaption.Left, lblSelectedStreamCaption.Top + lblSelectedStreamCaption.Height + 5)
        With btnRename
            pnlLiveStream.Controls.Add(btnRename)
            .Parent = pnlLiveStream
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(lblSelectedStream.Left, lblSelectedStream.Top + lblSelectedStream.Height + 5)
        End With
        chkSaveStream.Location = New Point(btnRename.Left, btnRename.Top + btnRename.Height + 15)
        chkSaveStream.Left = chkSaveStream.Left + 2
        pnlSaveStream.Location = New Point(chkSaveStream.Left, chkSaveStream.Top + chkSaveStream.Height + 8)
        ' Leaves the same margin on the right as the panel has on the left inside its parent.
        pnlSaveStream.Width = pnlSaveStream.Parent.Width - (2 * pnlSaveStream.Left)
        lblSaveCaption.Location = New Point(0, 0)
        txtStreamName.Location = New Point(lblSaveCaption.Left, lblSaveCaption.Top + lblSaveCaption.Height)
        txtStreamName.Width = cboSource.Width - 2
        ' Each panel's height is the bottom edge of its last child, so the live panel ends just
        ' below the file name box.
        pnlSaveStream.Height = txtStreamName.Top + txtStreamName.Height
        pnlLiveStream.Height = pnlSaveStream.Top + pnlSaveStream.Height
        'File stream panel
        pnlFileStream.Location = pnlLiveStream.Location
        pnlFileStream.Width = pnlLiveStream.Width
        ' The file panel starts 140 pixels taller than the live panel to give the list room.
        pnlFileStream.Height = pnlLiveStream.Height + 140
        lblStreams.Location = New Point(0, 5)
        lstStreams.Location = New Point(2, lblStreams.Top + lblStreams.Height)
        lstStreams.Width = pnlFileStream.Width - (2 * lstStreams.Left)
        lblSelectedStreamer.Text = ""
        ' The server name is shown only when a server object exists and reports that it is
        ' running; otherwise the label stays empty.
        If Not APPMODEL.VideoStreamServer Is Nothing Then
            If APPMODEL.VideoStreamServer.Server(Streamer.Properties.ServerIsRunning) Then
                lblSelectedStreamer.Text = APPMODEL.VideoStreamServer.Server(Streamer.Properties.ServerName)
            End If
        End If
        'Wait message
        m_bChangingStream = True
        ' The flag stays set across this resize so the Resize handler does not lay out buttons
        ' before the combo has an index.
        Size = lblWait.Size
        m_bChangingStream = False
        ' The wait label fills the form until ServerInfoChanged hides it. CultureChanged
        ' dereferences Target, so a missing Target fails here.
        ShowWaitMessage(True)
        CultureChanged()
        'Get streamers
        MySTM.GetStreamServers()
    End Sub

    ''' <summary>
    ''' Lays out the file-source view as the user resizes: buttons sit 45 pixels above the bottom
    ''' edge and the file panel takes the remaining height less 100. It is skipped for the live
    ''' source (index 0) and during code-driven resizes.
    ''' </summary>
    Private Sub frmVideoStreamSelect_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not m_bChangingStream Then
            If Not cboSource.SelectedIndex = 0 Then
                btnOK.Location = New Point(pnlFileStream.Left, Me.Height - btnOK.Height - 45)
                btnCancel.Location = New Point(btnOK.Left + btnOK.Width + 5, btnOK.Top)
                btnRefresh.Location = New Point(btnCancel.Left + btnCancel.Width + 10, btnCancel.Top)
                pnlFileStream.Width = Me.Width - (cboSource.Left * 2)
                pnlFileStream.Height = Me.Height - pnlFileStream.Top - 100
                lblSelectedStreamerCaption.Location = New Point(pnlFileStream.Left, pnlFileStream.Top + pnlFileStream.Height + 10)
                lblSelectedStreamer.Location = New Point(lblSelectedStreamerCaption.Left + lblSelectedStreamerCaption.Width + 2, lblSelectedStreamerCaption.Top)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter and Escape run the same handlers as the OK and Cancel buttons, including the OK
    ''' validation.
    ''' </summary>
    Private Sub frmVideoStreamSelect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter : btnOK_ButtonMouseClick(btnOK)
            Case Keys.Escape : btnCancel_ButtonMouseClick(btnCancel)
        End Select
    End Sub
#End Region

#Region " Public methods & properties "
    Public Property Target() As Object
        Get
            Return m_oTarget
        End Get
        Set(ByVal Value As Object)
            m_oTarget = Value
        End Set
    End Property
    ''' <summary>
    ''' Applies localized captions. The source caption gets a target suffix such as " (Session A)"
    ''' for a session labelled A, or " (All students)". When both type checks match, the second one
    ''' wins.
    ''' </summary>
    Public Sub CultureChanged()
        Dim sTarget As String = ""

        'Caption for target type
        If Target.GetType Is APPMODEL.ActiveSession.GetType Then sTarget = " (" & LOCAL.Text("CROOM_TTIP_SESSION", "Session") & " " & APPMODEL.ActiveSession.Label & ")"
        If Target.GetType Is APPMODEL.GetType Then sTarget = " (" & LOCAL.Text("CROOM_TTIP_ALL", "All students") & ")"

        'Captions
        lblStreams.Text = LOCAL.Text("VSTREAM_LST_TITLE", "Select one of the file streams or files")
        lblSelectedStreamerCaption.Text = LOCAL.Text("VSTREAM_SELECTED_STREAM", "Selected stream server:")
        lblSelectType.Text = LOCAL.Text("VSTREAM_SOURCE_TITLE", "Select stream source") & sTarget
        lblSaveCaption.Text = LOCAL.Text("VSTREAM_GIVE_FILENAME", "Give a file name")
        chkSaveStream.Text = LOCAL.Text("VSTREAM_CHK_SAVE", "Save the stream to a file")
        ' Moved after the caption text changes so the server name stays 2 pixels right of the
        ' caption.
        lblSelectedStreamer.Location = New Point(lblSelectedStreamerCaption.Left + lblSelectedStreamerCaption.Width + 2, lblSelectedStreamerCaption.Top)

        'Buttons
        btnOK.ButtonText = LOCAL.Text("VSTREAM_BTN_OK", "OK")
        btnCancel.ButtonText = LOCAL.Text("VSTREAM_BTN_CANCEL", "Cancel")
        btnRefresh.ButtonText = LOCAL.Text("VSTREAM_BTN_REFRESH", "Refresh")
        btnRefresh.ButtonToolTip = LOCAL.Text("VSTREAM_TTIP_REFRESH", "Get server information and refresh lists")
        btnRename.ButtonText = LOCAL.Text("VSTREAM_BTN_RENAME", "Rename")
    End Sub
    ''' <summary>
    ''' Refills the source combo and the stream list from the current server, selects the target's
    ''' current source (after Refresh, the source the user had chosen), and removes the wait message.
    ''' </summary>
    Public Sub ServerInfoChanged()
        Dim cur As Hashtable

        ' Without sources the dialog cannot work, so it closes with Abort after telling the user
        ' which server failed.
        If Not FillSourceCombo(APPMODEL.VideoStreamServer) Then
            MessageBox.Show(LOCAL.Text("VSTREAM_DLG_SOURCES_FAILED", "Getting sources from selected video stream server failed.") & ControlChars.NewLine & ControlChars.NewLine & APPMODEL.VideoStreamServer.Server(Streamer.Properties.ServerName), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Dispose()
            Return
        End If
        'Select current stream
        cur = New Hashtable
        ' The last matching check decides; for any other target type, cur stays empty and the live
        ' branch runs with empty values.
        If Target.GetType Is APPMODEL.ActiveSession.GetType Then cur = APPMODEL.ActiveSession.SelectedVideoStream
        If Target.GetType Is APPMODEL.GetType Then cur = APPMODEL.SelectedVideoStream
        ' The stored type is compared by value with File. Any other value, or none, is handled as
        ' live.
        If m_bRefreshed Then
            ' Once refreshed, every server report keeps the source the user had chosen.
        ElseIf Object.Equals(cur(Streamer.Properties.StreamType), Streamer.HttpTexts.Properties.File) Then
            m_iCurIndex = 1
        Else
            ' For a live source, a stored stream name means the stream was being saved, so the
            ' save box is pre-checked with that name, and the stored GUID is offered as the live
            ' stream name.
            m_iCurIndex = 0
            Dim sName As String
            sName = cur(Streamer.Properties.StreamName)
            If sName Is Nothing Then sName = ""
            If sName.Length > 0 Then
                chkSaveStream.Checked = True
                txtStreamName.Text = sName
            End If
            m_sLiveStreamName = cur(Streamer.Properties.StreamGuid)
            If m_sLiveStreamName Is Nothing Then m_sLiveStreamName = ""

        End If
        ' The list is filled before the combo index is set, because selecting the file source
        ' calls SelectCurrentFile, which needs the list items.
        FillStreamsList(APPMODEL.VideoStreamServer)
        cboSource.SelectedIndex = m_iCurIndex
        If m_iCurIndex = 0 Then
            ' In the live layout, the current size becomes the smallest size the user can drag to.
            Me.MinimumSize = Me.Size
        End If
        CultureChanged()
        ShowWaitMessage(False)

    End Sub
#End Region
    ''' <summary>
    ''' Builds "&lt;tutor name&gt; YYYY-MM-DD HH_MM_SS" with a 24-hour clock and two-digit padding,
    ''' so single-digit month 3 becomes "03". Two calls in the same second give the same name.
    ''' </summary>
    Private Function GetUniqueStreamName() As String
        Return APPMODEL.TutorPreference.Name & " " & Now.Year.ToString.PadLeft(2, "0"c) & "-" & Now.Month.ToString.PadLeft(2, "0"c) & "-" & Now.Day.ToString.PadLeft(2, "0"c) & " " & Now.Hour.ToString.PadLeft(2, "0"c) & "_" & Now.Minute.ToString.PadLeft(2, "0"c) & "_" & Now.Second.ToString.PadLeft(2, "0"c)
    End Function
    ''' <summary>
    ''' Copies the server's source names into the combo in array order. The rest of the form treats
    ''' index 0 as live and any other index as files, so that order gives each entry its meaning.
    ''' Returns False for a null server or an empty source array.
    ''' </summary>
    Private Function FillSourceCombo(ByVal oServer As StreamerServer) As Boolean
        Dim sItem As String
        Dim i As Integer
        Dim sourceCnt, upperSrc As Integer

        If oServer Is Nothing Then Return False
        sourceCnt = oServer.Sources.Length
        If sourceCnt.Equals(0) Then Return False
        upperSrc = oServer.Sources.GetUpperBound(0)
        cboSource.Items.Clear()
        'Get sources to combobox
        For i = 0 To upperSrc
            sItem = oServer.Sources.GetValue(i)
            cboSource.Items.Add(sItem)
        Next
        If cboSource.Items.Count > 0 Then cboSource.SelectedItem = 0
        Return True
    End Function
    ''' <summary>
    ''' Splits the server's streams. A stream of type Live becomes m_CurrentStreamHash and is not
    ''' listed; if several are Live, the last one wins. Other streams are listed as "Stream", and
    ''' every file is listed as "File". The STREAM_JOINSTREAM flag is True for streams and False for
    ''' files. Returns whether anything was listed.
    ''' </summary>
    Private Function FillStreamsList(ByVal oServer As StreamerServer) As Boolean
        Dim oItem As ListViewItem
        Dim oSubItem As ListViewItem.ListViewSubItem
        If oServer Is Nothing Then Return False
        Dim i As Integer
        Dim cnt As Integer
        Dim hashStream As New Hashtable
        Dim hashFile As Hashtable
        cnt = oServer.Streams.Length
        lstStreams.Items.Clear()

        'Get live streams
        For i = 0 To cnt - 1
            hashStream = oServer.Streams(i)
            If hashStream(Streamer.Properties.StreamType).Equals(Streamer.HttpTexts.Values.Source.Live) Then
                m_CurrentStreamHash = hashStream
                m_CurrentStreamHash(MySTM.STREAM_JOINSTREAM) = True
            Else
                oItem = New ListViewItem
                oSubItem = New ListViewItem.ListViewSubItem
                hashStream(MySTM.STREAM_JOINSTREAM) = True
                oItem.Text = hashStream(Streamer.Properties.StreamName)
                oItem.Tag = hashStream
                oSubItem.Text = LOCAL.Text("VSTREAM_LST_STREAM", "Stream")
                oItem.SubItems.Add(oSubItem)
                lstStreams.Items.Add(oItem)
            End If
        Next
        'fill files
        hashFile = New Hashtable
        For i = 0 To oServer.Files.Length - 1
            hashFile = oServer.Files(i)
            hashFile(MySTM.STREAM_JOINSTREAM) = False
            oItem = New ListViewItem
            oSubItem = New ListViewItem.ListViewSubItem
            oItem.Text = hashFile(Streamer.Properties.StreamName)
            oItem.Tag = hashFile
            oSubItem.Text = LOCAL.Text("VSTREAM_LST_FILE", "File")
            oItem.SubItems.Add(oSubItem)
            lstStreams.Items.Add(oItem)
        Next
        Return lstStreams.Items.Count > 0
    End Function
    ''' <summary>
    ''' Selects the list item whose text equals the stream name stored for the target, counting the
    ''' index by hand. If no item matches, or the stored name is missing, the first item is
    ''' selected; the early return on an empty list makes that Item(0) access valid.
    ''' </summary>
    Private Sub SelectCurrentFile()
        Dim iStreamIndex As Integer = -1
        Dim hash As New Hashtable
        Dim bSelReady As Boolean
        Dim sCurName As String
        Dim item As ListViewItem
        If lstStreams.Items.Count = 0 Then Return
        If Target.GetType Is APPMODEL.ActiveSession.GetType Then hash = APPMODEL.ActiveSession.SelectedVideoStream
        If Target.GetType Is APPMODEL.GetType Then hash = APPMODEL.SelectedVideoStream
        sCurName = hash(Streamer.Properties.StreamName)
        For Each item In lstStreams.Items
            iStreamIndex += 1
            If item.Text.Equals(sCurName) Then
                lstStreams.Items.Item(iStreamIndex).Selected = True
                bSelReady = True
                Exit For
            End If
        Next
        If Not bSelReady Then lstStreams.Items.Item(0).Selected = True
        lstStreams.Focus()

    End Sub
    ''' <summary>
    ''' When shown, the label docks to fill the whole form and hides the controls under it. Hiding
    ''' only changes visibility.
    ''' </summary>
    Private Sub ShowWaitMessage(ByVal bShow As Boolean)
        If bShow Then
            With lblWait
                .Location = New Point(0, 0)
                .BackColor = BRAND.APPTEXT_COLOR
                .Dock = DockStyle.Fill
                .Text = LOCAL.Text("VSTREAM_GETTING_SERVER", "Getting server information.  Please wait...")
            End With
        End If
        lblWait.Visible = bShow
    End Sub
#Region " Button1 events"
    ''' <summary>
    ''' Brings the main view to the top before closing with Cancel. The target's stored stream is
    ''' not changed.
    ''' </summary>
    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        APPVIEW.TopMost = True
        Me.Visible = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the chosen stream description and stores it on the target. A hidden save box means a
    ''' live stream already runs, so only its display name is set. Otherwise a new live stream is
    ''' described and any save name is checked. For a file source, a list selection is required.
    ''' </summary>
    Private Sub btnOK_ButtonMouseClick(ByVal sender As Object) Handles btnOK.ButtonMouseClick

        If cboSource.SelectedIndex = 0 Then
            If chkSaveStream.Visible Then
                txtStreamName.Text = txtStreamName.Text.Trim
                If chkSaveStream.Checked Then
                    If txtStreamName.Text.Trim.Length = 0 Then
                        ' Yes uses the shown stream name as the file name; No and Cancel both
                        ' return and leave the dialog open for editing.
                        If MessageBox.Show(LOCAL.Text("VSTREAM_DLG_NOFILENAME", "File name has to be defined if the stream is going to be saved. Use the stream name as a file name?") & ControlChars.NewLine & LOCAL.Text("VSTREAM_DLG_FILENAME", "File name:") & " '" & lblSelectedStream.Text & "'", BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            txtStreamName.Text = lblSelectedStream.Text
                        Else
                            Return
                        End If
                    End If
                    ' A name already on the server blocks OK until the user changes it.
                    If clsAppController.FileExistsInStreamServer(APPMODEL.VideoStreamServer, txtStreamName.Text) Then
                        MessageBox.Show(LOCAL.Text("VSTREAM_DLG_FILEEXISTS", "File already exists in the video stream server. Please change the file name to continue.") & ControlChars.NewLine & LOCAL.Text("VSTREAM_DLG_FILENAME", "File name:") & " '" & txtStreamName.Text & "'", BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End If
                End If
                ' Marks a new live stream rather than a join. The GUID is the shown stream name,
                ' and the display name becomes the save file name when one is given.
                m_CurrentStreamHash(MySTM.STREAM_NEWLIVESTREAM) = True
                m_CurrentStreamHash(MySTM.STREAM_JOINSTREAM) = False
                m_CurrentStreamHash(Streamer.Properties.StreamGuid) = lblSelectedStream.Text
                m_CurrentStreamHash(MySTM.STREAM_GUINAME) = m_CurrentStreamHash(Streamer.Properties.StreamGuid)
                If chkSaveStream.Checked Then
                    m_CurrentStreamHash(Streamer.Properties.StreamName) = txtStreamName.Text
                    If txtStreamName.Text.Length > 0 Then
                        m_CurrentStreamHash(MySTM.STREAM_GUINAME) = txtStreamName.Text
                    End If
                End If

            Else
                m_CurrentStreamHash(MySTM.STREAM_GUINAME) = lblSelectedStream.Text
            End If
        Else
            If lstStreams.SelectedItems.Count = 0 Then
                MessageBox.Show(LOCAL.Text("VSTREAM_DLG_SELECT_FILE", "Select first one of the file streams or files to continue."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The item's Tag holds the hashtable that FillStreamsList stored, with its join flag
            ' already set.
            m_CurrentStreamHash = lstStreams.SelectedItems.Item(0).Tag
            m_CurrentStreamHash(MySTM.STREAM_GUINAME) = lstStreams.SelectedItems.Item(0).Text
        End If

        ' As in ServerInfoChanged, the target's type picks the owner; for any other type, nothing
        ' is stored but the dialog still returns OK.
        If Target.GetType Is APPMODEL.ActiveSession.GetType Then APPMODEL.ActiveSession.SelectedVideoStream = m_CurrentStreamHash
        If Target.GetType Is APPMODEL.GetType Then APPMODEL.SelectedVideoStream = m_CurrentStreamHash
        Me.Visible = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


    End Sub
    ''' <summary>
    ''' Keeps the current source index and sets m_bRefreshed, so the next ServerInfoChanged
    ''' reselects this source instead of the stored one.
    ''' </summary>
    Private Sub btnRefresh_ButtonMouseClick(ByVal sender As Object) Handles btnRefresh.ButtonMouseClick
        ShowWaitMessage(True)
        m_iCurIndex = cboSource.SelectedIndex
        m_bRefreshed = True
        MySTM.GetStreamServers()
    End Sub

    ''' <summary>
    ''' Renames the proposed live stream; an empty or cancelled input changes nothing.
    ''' </summary>
    Private Sub btnRename_ButtonMouseClick(ByVal sender As Object) Handles btnRename.ButtonMouseClick
        Dim sGiven As String

        sGiven = InputBox(LOCAL.Text("VSTREAM_DLG_GIVE_NAME", "Give name for the new live stream"), BRAND.THISAPPLICATION_NAME, lblSelectedStream.Text)
        sGiven = sGiven.Trim
        If sGiven.Length = 0 Then Return
        m_sLiveStreamName = sGiven
        lblSelectedStream.Text = sGiven
        ' The form widens to fit a long name, with 20 pixels to spare. Otherwise the panel returns
        ' to 304 pixels and the form to the combo width plus three left margins. With the combo at
        ' Left 15, that is the combo width plus 45.
        If lblSelectedStream.Width + lblSelectedStream.Parent.Left > Me.Width Then
            pnlLiveStream.Width = lblSelectedStream.Width
            Me.Width = lblSelectedStream.Width + lblSelectedStream.Parent.Left + 20
        Else
            pnlLiveStream.Width = 304
            Me.Width = cboSource.Width + (3 * cboSource.Left)
        End If
        pnlFileStream.Width = pnlLiveStream.Width

    End Sub
    ''' <summary>
    ''' Switches between the live and file views and recomputes the whole layout. Index -1, which
    ''' occurs while the combo is cleared, is ignored.
    ''' </summary>
    Private Sub cboSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSource.SelectedIndexChanged
        Dim sLiveStreamName As String = ""

        m_bChangingStream = True
        If cboSource.SelectedIndex = -1 Then Return

        If cboSource.SelectedIndex = 0 Then
            'Live stream
            pnlLiveStream.Visible = True
            pnlFileStream.Visible = False
            lblSelectedStreamerCaption.Location = New Point(pnlLiveStream.Left, pnlLiveStream.Top + pnlLiveStream.Height + 10)
            ' When the controller reports a running live stream, the dialog offers to join it
            ' under the name returned in sLiveStreamName. The save controls are hidden, which OK
            ' reads as a join.
            If clsSTMController.IsLiveStream(APPMODEL.VideoStreamServer, sLiveStreamName) Then
                lblSelectedStream.Text = sLiveStreamName
                lblSelectedStreamCaption.Text = LOCAL.Text("VSTREAM_JOIN_STREAM", "Join to available live stream:")
                chkSaveStream.Visible = False
                chkSaveStream.Checked = False
            Else
                lblSelectedStreamCaption.Text = LOCAL.Text("VSTREAM_CREATE_STREAM", "Create new live stream:")
                If m_sLiveStreamName Is Nothing Then m_sLiveStreamName = ""
                If m_sLiveStreamName.Length = 0 Then
                    lblSelectedStream.Text = GetUniqueStreamName()
                Else
                    lblSelectedStream.Text = m_sLiveStreamName
                End If
                chkSaveStream.Visible = True
            End If
            ' The file name box, its caption and Rename follow the save box, so they all appear
            ' only when a new stream is being created.
            txtStreamName.Visible = chkSaveStream.Visible
            lblSaveCaption.Visible = chkSaveStream.Visible
            btnRename.Visible = chkSaveStream.Visible
            ' Resets to the default width first, then widens only if the stream name does not fit.
            Me.Width = cboSource.Width + (3 * cboSource.Left)
            If lblSelectedStream.Width + lblSelectedStream.Parent.Left > Me.Width Then
                lblSelectedStream.Parent.Width = lblSelectedStream.Width
                pnlFileStream.Width = lblSelectedStream.Width
                Me.Width = lblSelectedStream.Width + lblSelectedStream.Parent.Left + 20
            End If
        Else
            'Stored file
            pnlLiveStream.Visible = False
            pnlFileStream.Visible = True
            lstStreams.Height = pnlFileStream.Height - lstStreams.Top
            lblSelectedStreamerCaption.Location = New Point(pnlFileStream.Left, pnlFileStream.Top + pnlFileStream.Height + 10)
            ' The form is sized to the file panel plus equal margins on both sides.
            Me.Width = pnlFileStream.Width + (2 * pnlFileStream.Left)
            SelectCurrentFile()
        End If
        lblSelectedStreamer.Location = New Point(lblSelectedStreamerCaption.Left + lblSelectedStreamerCaption.Width + 2, lblSelectedStreamerCaption.Top)
        ' Buttons go 10 pixels below the server caption, and the form ends 45 pixels below them,
        ' so the height follows the visible panel.
        btnOK.Location = New Point(pnlLiveStream.Left, lblSelectedStreamerCaption.Top + lblSelectedStreamerCaption.Height + 10)
        btnCancel.Location = New Point(btnOK.Left + btnOK.Width + 5, btnOK.Top)
        btnRefresh.Location = New Point(btnCancel.Left + btnCancel.Width + 10, btnCancel.Top)
        Me.Height = btnOK.Top + btnOK.Height + 45
        Me.Refresh()
        m_bChangingStream = False
    End Sub

    ''' <summary>
    ''' The file name panel is visible only while saving is checked, and focus moves to the name box
    ''' so the user can type at once.
    ''' </summary>
    Private Sub chkSaveStream_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaveStream.CheckedChanged
        pnlSaveStream.Visible = chkSaveStream.Checked
        If chkSaveStream.Checked Then txtStreamName.Focus()
    End Sub
    Private Sub lstStreams_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStreams.Resize
        ' The name column takes the width the type column leaves, less 8 pixels.
        lstStreams.Columns(0).Width = lstStreams.Width - lstStreams.Columns(1).Width - 8

    End Sub

#End Region

End Class
