' Drives a three-tab dialog through which this workstation copies sound-device settings between
' student workstations, clears their temporary files and collects their log files into a local
' folder. Each tab has its own list of accepted users, rebuilt by an Update…Studlist method, while
' one set of select-all, clear and refresh buttons is re-parented onto whichever tab is shown.
' Commands go out as GUICustomMessage.Message objects with a Hashtable payload, sent to each
' checked student through MySTM. Replies come back as STM properties, and public callbacks such as
' StudentLogfilesStateChanged turn them into row status text. The one-shot tmrDelay re-reads that
' state after a send; on the log tab it rearms itself until every checked student and every local
' zip job has finished, then hands the collection folder to clsProcessStarter.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports CmdButton
Imports GUICommon
Imports GUICustomMessage
Imports NCommon
Imports STM.Objects
Imports System.Windows.Forms.ComboBox
Imports System.Drawing.Drawing2D


Public Class frmStudSettings

#Region "Declarations"

    ''' <summary>
    ''' Created in code rather than placed on a page, because frmForm_Load and
    ''' tabSettings_SelectedIndexChanged move this button and its two siblings onto the selected tab
    ''' page, so one set serves all three lists.
    ''' </summary>
    Private WithEvents btnSelectAllStuds As CmdButton.CmdButton = New CmdButton.CmdButton

    Private WithEvents btnRemoveSelections As CmdButton.CmdButton = New CmdButton.CmdButton

    Private WithEvents btnRefresh As CmdButton.CmdButton = New CmdButton.CmdButton

    ''' <summary>
    ''' Holds one item per possible sound-setting source: the Tutor entry tagged with MYWORKSTATION
    ''' plus each student whose SoundWizard/Content is set; UpdateSoundSetStudlist fills it and
    ''' lnkSelectWS_MouseDown shows it.
    ''' </summary>
    Private WithEvents mnuSources As System.Windows.Forms.ContextMenu = New System.Windows.Forms.ContextMenu

    ''' <summary>
    ''' Set only at the end of frmForm_Load so tabSettings_SizeChanged leaves the column widths
    ''' alone while the controls are still being laid out.
    ''' </summary>
    Private m_bFormLoaded As Boolean

    ''' <summary>
    ''' Flag and count of local zip jobs started by CompressTutorLogs and CompressServerLogs; each
    ''' start raises the count, each failed start or ZippingComplete lowers it, and the flag clears
    ''' when it reaches zero. tmrDelay_Tick keeps waiting while either shows work.
    ''' </summary>
    Private m_bCompressing As Boolean
    Private m_iCompressCount As Integer
    ''' <summary>
    ''' Non-empty once btnCollectLogs_Click has shared the collection folder; FormClosing uses that
    ''' to decide whether to remove the share.
    ''' </summary>
    Private m_sLogfileCollectShareName As String = ""
    ''' <summary>
    ''' Local folder under the temp path where all collected zips land; set in frmForm_Load.
    ''' </summary>
    Private m_sLogfileCollectFolder As String = ""

    ''' <summary>
    ''' Values 0, 1 and 2 are compared directly with tabSettings.SelectedIndex, so their order must
    ''' match the order of the tab pages.
    ''' </summary>
    Private Enum StudSetting

        SoundSetting
        TempFiles
        LogFiles

    End Enum

    ''' <summary>
    ''' Sent under the Command key of a StudentSetting message: SetCurrentContentToSTM asks a
    ''' student to publish its current setting, ApplyNewValue carries a new one under the Content
    ''' key.
    ''' </summary>
    Private Enum SoundSettingCommand

        SetCurrentContentToSTM
        ApplyNewValue

    End Enum

    ''' <summary>
    ''' Compared with the integer students publish in LogfilesCollect/State, so the numbering must
    ''' agree with the sender; SendingComplete and Exception are the two end states tmrDelay_Tick
    ''' waits for.
    ''' </summary>
    Private Enum LogCollectState

        Compressing
        Sending
        SendingComplete
        Exception

    End Enum

#End Region

    Public Sub New()

        InitializeComponent()

    End Sub

#Region "Form events, overrides"

    Private Sub frmStudSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
            Handles Me.FormClosed

        '*** Log ***
        APPLOG.WriteLine("Student settings window closed")
        APPLOG.WriteLine("")

    End Sub

    ''' <summary>
    ''' Removes the classroom share of the collection folder if btnCollectLogs_Click created one; an
    ''' empty share name means no student collection was requested while the form was open.
    ''' </summary>
    Private Sub frmStudSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles Me.FormClosing

        If m_sLogfileCollectShareName.Length > 0 Then

            MySTM.ShareLogfileCollectionFolder(False, m_sLogfileCollectFolder, MySTM.Classroom, m_sLogfileCollectShareName)

        End If

    End Sub

    ''' <summary>
    ''' Lays out the three tabs relative to one another, fills their lists, sets the texts and then
    ''' asks every student to publish its sound setting. The order matters: positions on the temp
    ''' and log tabs copy positions computed for the sound tab, and QuerySoundSettingContents needs
    ''' lstSoundSetStuds already filled.
    ''' </summary>
    Private Sub frmForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Icon = APPVIEW.Icon

        BackColor = BRAND.APPBG_COLOR
        pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
        pnlTop.BackColor = pnlBottom.BackColor

        ' GetTempPath ends with a directory separator, so plain concatenation gives a folder
        ' directly under the temp directory.
        m_sLogfileCollectFolder = IO.Path.GetTempPath & "PridelioLogCollect"

        '--------------------------------------------------------------------------------
        '   Sound setting tab control initialization and translation
        '--------------------------------------------------------------------------------

        lblTargetStuds.Location = New Point(10, 20)

        '*** Target ws selection control button initializing ***
        With btnSelectAllStuds

            ' Added to the form and then re-parented to the selected tab, the sound-setting page
            ' at load, so the button shows on that page.
            Controls.Add(btnSelectAllStuds)
            .ButtonText = ""
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = CType(GUICommon.IconIndex.CHECKALL_30, CmdButton.NIcon)
            .ButtonIconLocation = New System.Drawing.Point(.ButtonIconLocation.X, 2)
            .Enabled = True
            .TabStop = False
            .Parent = tabSettings.SelectedTab
            ' Right-aligns the button with the list's right edge and bottom-aligns it with the
            ' label; with a 400-wide list at Left 10 and a 30-wide button, Left becomes 10 + 400 -
            ' 30 = 380.
            .Location = New System.Drawing.Point( _
              lstSoundSetStuds.Left + lstSoundSetStuds.Width - .Width, _
                    lblTargetStuds.Top + lblTargetStuds.Height - .Height)
            ' Adding the two flags with + yields an Integer, hence the CType back to AnchorStyles.
            .Anchor = CType(AnchorStyles.Top + AnchorStyles.Right, AnchorStyles)

        End With

        ' Placed directly left of the select-all button, and btnRefresh in turn left of this one,
        ' so the three form a row ending at the list's right edge.
        With btnRemoveSelections

            Controls.Add(btnRemoveSelections)
            .ButtonText = ""
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = CType(GUICommon.IconIndex.UNCHECKALL_30, CmdButton.NIcon)
            .ButtonIconLocation = New System.Drawing.Point(.ButtonIconLocation.X, 2)
            .Enabled = True
            .TabStop = False
            .Parent = tabSettings.SelectedTab

            '*** Place tool ***
            .Location = New Point( _
              btnSelectAllStuds.Left - .Width, btnSelectAllStuds.Top)
            .Anchor = CType(AnchorStyles.Top + AnchorStyles.Right, AnchorStyles)

        End With

        With btnRefresh

            Controls.Add(btnRefresh)
            .ButtonText = ""
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = CType(GUICommon.IconIndex.REFRESH_30, CmdButton.NIcon)
            .ButtonIconLocation = New System.Drawing.Point(.ButtonIconLocation.X, 2)
            .Enabled = True
            .TabStop = False
            .Parent = tabSettings.SelectedTab

            '*** Place tool ***
            .Location = New Point( _
              btnRemoveSelections.Left - .Width, btnRemoveSelections.Top)
            .Anchor = CType(AnchorStyles.Top + AnchorStyles.Right, AnchorStyles)

        End With

        '*** Student listview ***
        lstSoundSetStuds.Location = New Point( _
           lblTargetStuds.Left, btnSelectAllStuds.Top + btnSelectAllStuds.Height + 2)

        '*** Right side title, info, link and selected workstation field ***

        lblSoundSetTitle.BackColor = BackColor
        ' The right-hand column starts 10 pixels right of the list; the info label is indented a
        ' further 10 pixels and narrowed by the same amount so both end at the same right edge.
        lblSoundSetTitle.Location = New Point( _
          lstSoundSetStuds.Left + lstSoundSetStuds.Width + 10, lstSoundSetStuds.Top)

        lblSoundSetInfo.Location = New Point( _
          lblSoundSetTitle.Left + 10, lblSoundSetTitle.Top + lblSoundSetTitle.Height + 15)
        lblSoundSetInfo.Width = lblSoundSetTitle.Width - 10

        lnkSelectWS.Location = New Point( _
          lblSoundSetInfo.Left, lblSoundSetInfo.Top + lblSoundSetInfo.Height + 25)

        ' The label's Tag stays Nothing until a source is picked in mnuSoundSetSource_Click;
        ' QuerySoundSettingContents, lnkSelectWS_MouseDown and btnSoundSetCopy_Click compare rows
        ' against that Tag.
        lblSoundSetSelectedWS.Text = LOCAL.Text("STUDSET_SS_NOSOURCE", "Not defined")
        lblSoundSetSelectedWS.Location = New Point(lnkSelectWS.Left, lnkSelectWS.Top + lnkSelectWS.Height + 10)
        lblSoundSetSelectedWS.Width = lblSoundSetInfo.Width - 20

        '*** Button ***
        btnSoundSetCopy.Location = New Point(lblSoundSetSelectedWS.Left, pnlBottom.Top - 200)
        ' Stays disabled until a source is chosen, since btnSoundSetCopy_Click reads the source
        ' from the label Tag.
        btnSoundSetCopy.Enabled = False

        '*** Sound setting studs listview ***
        UpdateSoundSetStudlist()

        '--------------------------------------------------------------------------------
        '   Temp files tab control initialization and translation
        '--------------------------------------------------------------------------------

        lstTempFilesStuds.Location = lstSoundSetStuds.Location

        lblTempFilesTitle.BackColor = BackColor
        ' The temp-file and log tabs reuse the sound tab's computed positions so the three pages
        ' line up when switching.
        lblTempFilesTitle.Location = lblSoundSetTitle.Location

        lblTempFilesInfo.Location = lblSoundSetInfo.Location
        lblTempFilesInfo.Width = lblSoundSetInfo.Width
        btnRemoveTempFiles.Location = btnSoundSetCopy.Location

        ' The options group sits directly under the info label.
        gbTempOptions.Location = New Point(lblTempFilesInfo.Left, lblTempFilesInfo.Top + lblTempFilesInfo.Height)
        chkRemoveLogfiles.Width = lblTempFilesInfo.Width

        UpdateTempFilesStudlist()

        '--------------------------------------------------------------------------------
        '   Log files tab control initialization and translation
        '--------------------------------------------------------------------------------

        lstLogfilesStuds.Location = lstSoundSetStuds.Location

        lblLogfilesTitle.BackColor = BackColor
        lblLogfilesTitle.Location = lblSoundSetTitle.Location

        lblLogfilesInfo.Location = lblSoundSetInfo.Location
        ' A fixed height of 100 gives gbTutorOptions, placed right below it, a known position.
        lblLogfilesInfo.Size = New Size(lblSoundSetInfo.Width, 100)

        gbTutorOptions.Location = New Point(lblLogfilesInfo.Left, lblLogfilesInfo.Top + lblLogfilesInfo.Height)
        gbTutorOptions.Width = lblLogfilesInfo.Width

        btnCollectLogs.Location = btnSoundSetCopy.Location

        ' Server logs can only be collected when a study server path is configured on this
        ' machine.
        chkCollectServer.Enabled = RegLOCALMACHINE.StudyServerPath.Length > 0

        lnkOpenLogfolder.Enabled = True

        UpdateLogFilesStudlist()

        '-----------------------------------------------------------------
        '   This form initializations
        '-----------------------------------------------------------------

        MinimumSize = Size

        '*** Translating ***
        CultureChanged()

        ' Runs after the list is filled and translated so every row's status column can be
        ' overwritten with the querying text; newly arriving settings then reach the list through
        ' StudentDeviceAssociationChanged.
        QuerySoundSettingContents()

        '*** Log ***
        APPLOG.WriteLine("")
        APPLOG.WriteLine("Student settings window opened")

        m_bFormLoaded = True

    End Sub

#Region "CultureChanged"

    ''' <summary>
    ''' Sets every visible text through LOCAL.Text and is public so it can be run again while the
    ''' form is open. lnkOpenLogfolder is positioned here, after its text is set, because its Left
    ''' is computed from its own Width.
    ''' </summary>
    Public Sub CultureChanged()

        '*** Title ***
        Text = LOCAL.Text("STUDSET_WIN", "Student settings")

        '*** Buttons ***
        btnClose.Text = LOCAL.Text("STUDSET_BTN_CLOSE", "Close")

        '*** Labels ***
        lblTitle.Text = LOCAL.Text("STUDSET_TITLE", "Setting student preferencies")
        lblInfoText.Text = LOCAL.Text("STUDSET_INFO", "Select preference and do appropriate settings to student workstations")

        '*** Tab control ***
        tabSettings.TabPages(0).Text = LOCAL.Text("STUDSET_TAB_SOUNDSET", "Sound setting")
        tabSettings.TabPages(1).Text = LOCAL.Text("STUDSET_TAB_TEMPFILES", "Temporary files")

        '--------------------------------------------------------------------------------
        '   Sound setting tab control initialization and translation
        '--------------------------------------------------------------------------------

        lblTargetStuds.Text = LOCAL.Text("STUDSET_TARGET_WS", "Target workstations")
        btnSelectAllStuds.ButtonToolTip = LOCAL.Text("STUDSET_BTN_SELECTALL", "Select all")
        btnRemoveSelections.ButtonToolTip = LOCAL.Text("STUDSET_BTN_REMOVESELECTIONS", "Remove selections")
        btnRefresh.ButtonToolTip = LOCAL.Text("STUDSET_BTN_REFRESH", "Refresh")
        lstSoundSetStuds.Columns(0).Text = LOCAL.Text("STUDSET_COL_PCNAME", "PC name")
        lstSoundSetStuds.Columns(1).Text = LOCAL.Text("STUDSET_COL_USERNAME", "User name")
        lstSoundSetStuds.Columns(2).Text = LOCAL.Text("STUDSET_COL_STATUS", "Status")

        lblSoundSetTitle.Text = LOCAL.Text("STUDSET_SS_TITLE", "Copying preset audio settings to other student workstations")
        ' Each numbered step is separated from the next by a blank line, made of two CrLf pairs.
        Dim sText As String = LOCAL.Text("STUDSET_SS_INFO_1", "1. Select the source workstation where the sound setting has been done and saved") & ControlChars.CrLf & ControlChars.CrLf
        sText &= LOCAL.Text("STUDSET_SS_INFO_2", "2. Select target workstations where to copy the settings") & ControlChars.CrLf & ControlChars.CrLf
        sText &= LOCAL.Text("STUDSET_SS_INFO_3", "3. Click the 'Copy settings' button")
        lblSoundSetInfo.Text = sText
        lnkSelectWS.Text = LOCAL.Text("STUDSET_SS_SELECTSOURCE", "Select source workstation")
        btnSoundSetCopy.Text = LOCAL.Text("STUDSET_BTN_COPYSETTINGS", "Copy settings")

        '--------------------------------------------------------------------------------
        '   Temp files tab control initialization and translation
        '--------------------------------------------------------------------------------

        lblTempFilesTitle.Text = LOCAL.Text("STUDSET_TF_TITLE", "Removing temporary files from student workstations")
        sText = LOCAL.Text("STUDSET_TF_INFO_1", "1. Select desired file removing options") & ControlChars.CrLf & ControlChars.CrLf
        sText &= LOCAL.Text("STUDSET_TF_INFO_2", "2. Select target workstations ") & ControlChars.CrLf & ControlChars.CrLf
        sText &= LOCAL.Text("STUDSET_TF_INFO_3", "3. Click the 'Remove files' button")
        lblTempFilesInfo.Text = sText

        btnRemoveTempFiles.Text = LOCAL.Text("STUDSET_BTN_REMOVEFILES", "Remove files")
        chkRemoveLogfiles.Text = LOCAL.Text("STUDSET_CHK_REMOVELOGS", "Remove current log files")
        gbTempOptions.Text = LOCAL.Text("STUDSET_REMOVEOPTIONS", "Removing options")

        '--------------------------------------------------------------------------------
        '   Log files tab control initialization and translation
        '--------------------------------------------------------------------------------

        lblLogfilesTitle.Text = LOCAL.Text("STUDSET_LF_TITLE", "Collecting log files from student workstations")
        sText = LOCAL.Text("STUDSET_LF_INFO_1", "1. Select desired file collecting options") & ControlChars.CrLf & ControlChars.CrLf
        sText &= LOCAL.Text("STUDSET_LF_INFO_2", "2. Select target workstations ") & ControlChars.CrLf & ControlChars.CrLf
        sText &= LOCAL.Text("STUDSET_LF_INFO_3", "3. Click the 'Collect log files' button")
        lblLogfilesInfo.Text = sText

        gbTutorOptions.Text = LOCAL.Text("STUDSET_GB_TUTORWS", "This workstation options")
        chkCollectServer.Text = LOCAL.Text("STUDSET_CHK_SERVERLOGS", "Collect Study server logs")
        chkCollectTutorLog.Text = LOCAL.Text("STUDSET_CHK_TUTORCLIENTLOGS", "Collect Tutor and client logs")
        btnCollectLogs.Text = LOCAL.Text("STUDSET_BTN_COLLECTLOGS", "Collect log files")
        lnkOpenLogfolder.Text = LOCAL.Text("STUDSET_LNK_OPENLOGFOLDER", "Open collection folder")
        ' Right-aligned 5 pixels from its parent's right edge and 160 pixels above the bottom
        ' panel.
        lnkOpenLogfolder.Location = New Point(lnkOpenLogfolder.Parent.Width - lnkOpenLogfolder.Width - 5, pnlBottom.Top - 160)
        '-----------------------------------------------------------------
        '   Student listview column headers
        '-----------------------------------------------------------------

        colPCName.Text = LOCAL.Text("STUDSET_COL_PCNAME", "PC name")
        ' The same three headers are set for each of the three list views.
        ColumnHeader1.Text = LOCAL.Text("STUDSET_COL_PCNAME", "PC name")
        ColumnHeader4.Text = LOCAL.Text("STUDSET_COL_PCNAME", "PC name")
        colName.Text = LOCAL.Text("STUDSET_COL_USERNAME", "User name")
        ColumnHeader2.Text = LOCAL.Text("STUDSET_COL_USERNAME", "User name")
        ColumnHeader5.Text = LOCAL.Text("STUDSET_COL_USERNAME", "User name")
        colStatus.Text = LOCAL.Text("STUDSET_COL_STATUS", "Status")
        ColumnHeader3.Text = LOCAL.Text("STUDSET_COL_STATUS", "Status")
        ColumnHeader6.Text = LOCAL.Text("STUDSET_COL_STATUS", "Status")
        TabPage3.Text = LOCAL.Text("PREFS_STUDENT_SETTINGS_LOG_FILES", "Log files")

    End Sub

#End Region

#End Region

#Region "Listview updates according to setting selections"

    '*** Update selection overload to be called from outside the form without additional calls ***
    Private Sub UpdateSoundSetStudlist()

        ' Nothing selects the full-rebuild branch of the overload below.
        UpdateSoundSetStudlist(Nothing)

    End Sub

    ''' <summary>
    ''' With Nothing, rebuilds the whole list and source menu from the accepted users; with a
    ''' student, replaces only that student's row and menu item and the Tutor entry. In both cases
    ''' the Tutor's current device associations are exported and stored in its own STM property
    ''' first, so the Tutor can serve as a source too. A row whose SoundWizard/Content is missing is
    ''' checked as a copy target, while a row that has content becomes a source menu item.
    ''' </summary>
    Private Sub UpdateSoundSetStudlist(ByVal oStud As clsUser)

        Dim list As New SortedList
        Dim oUser As clsUser
        Dim sDevAss As String
        Dim oListItem As ListViewItem

        '*** Update sound settings from teacher ***
        If oStud Is Nothing Then

            ' Replaces the empty SortedList; its values are enumerated below in key order.
            list = APPMODEL.Controller.GetAcceptedUsers

            lstSoundSetStuds.Items.Clear()

            mnuSources.MenuItems.Clear()

            '*** Update only this student ***
        Else

            ' Keyed by the ID text, so the loop below adds just this one row.
            list.Add(oStud.ID.ToString, oStud)

            '*** Iterate a copy so that removing items does not skip any of them ***
            Dim oMenuItems(mnuSources.MenuItems.Count - 1) As MenuItem
            mnuSources.MenuItems.CopyTo(oMenuItems, 0)

            For Each oItem As MenuItem In oMenuItems

                If Not oItem Is Nothing Then

                    ' The Tutor entry is removed too because it is added again below on every
                    ' call, which would otherwise duplicate it.
                    If oItem.Tag Is MYWORKSTATION Then mnuSources.MenuItems.Remove(oItem)

                    If oItem.Tag Is oStud Then mnuSources.MenuItems.Remove(oItem)

                End If

            Next

            For Each _oItem As ListViewItem In lstSoundSetStuds.Items

                If Not _oItem Is Nothing Then

                    ' The old row goes so the row added below is the only one for this student;
                    ' its checked state is then set afresh from the student's setting.
                    If _oItem.Tag Is oStud Then lstSoundSetStuds.Items.Remove(_oItem)

                End If

            Next

        End If

        '*** Update sound settings from teacher ***
        APPLOG.WriteLine("Updating Tutor sound settings to STM")

        '*** Get Tutor only on top of the list ***
        sDevAss = MySTM.Statemanager.MixerOperations.ExportDeviceAssociations
        APPLOG.WriteLine("   Tutor SoundSettings: " & sDevAss)

        ' Stored on MYWORKSTATION so the Tutor's content can be read back like any student's;
        ' btnSoundSetCopy_Click reads SoundWizard/Content from the chosen source.
        MYWORKSTATION.SetSTMProperty("SoundWizard/Content", sDevAss, False, False)

        Dim sTempDevAss As String = sDevAss

        APPLOG.WriteLine("  Tutor SoundSettings: " & sTempDevAss)

        ' A Nothing export leaves the Tutor out of the source menu.
        If Not sTempDevAss Is Nothing Then

            Dim oItem As New MenuItem
            With oItem

                .Text = LOCAL.Text("STUDSET_MNU_SOURCE_TUTOR", "Tutor   (this workstation)")
                .Tag = MYWORKSTATION
                AddHandler oItem.Click, AddressOf mnuSoundSetSource_Click
                mnuSources.MenuItems.Add(oItem)

            End With

        End If

        ' An empty user list still leaves the Tutor source entry in place.
        If list.Count = 0 Then Exit Sub

        APPLOG.WriteLine("Updating SoundSettings Student list")

        For Each oUser In list.Values

            oListItem = New ListViewItem
            With oListItem

                ' The row text includes the sound card number and is reused as the source menu
                ' text below.
                .Text = APPMODEL.Controller.GetStudentNameAddedWithSoundcardNr(oUser)
                .Tag = oUser

            End With

            Dim oSubItem As New ListViewItem.ListViewSubItem
            oSubItem.Text = oUser.Name
            oListItem.SubItems.Add(oSubItem)

            '*** Sound setting ***
            sDevAss = oUser.GetSTMProperty("SoundWizard/Content")
            APPLOG.WriteLine("  Getting settings from Student " & oUser.ID & " SoundSettings: " & sDevAss)
            oSubItem = New ListViewItem.ListViewSubItem

            ' Nothing means the student has no saved setting yet: the row is shown as missing and
            ' pre-checked as a target.
            If sDevAss Is Nothing Then

                oSubItem.Text = LOCAL.Text("STUDSET_STATE_MISSING", "Setting missing")
                oListItem.Checked = True

            Else

                oSubItem.Text = LOCAL.Text("STUDSET_STATE_DONE", "Setting done")

            End If
            oListItem.SubItems.Add(oSubItem)

            lstSoundSetStuds.Items.Add(oListItem)

            '*** Add to the sources ***
            If Not sDevAss Is Nothing Then

                Dim oItem As New MenuItem
                With oItem

                    ' The menu text pairs the row text with the user name in brackets; the Tag
                    ' carries the clsUser that btnSoundSetCopy_Click later reads.
                    .Text = oListItem.Text & "   (" & oUser.Name & ")"
                    .Tag = oUser
                    AddHandler oItem.Click, AddressOf mnuSoundSetSource_Click

                End With

                mnuSources.MenuItems.Add(oItem)

            End If

        Next

        ' The status column takes the remaining width minus a 5-pixel margin: a 500-wide list with
        ' 150 and 120 wide columns gives 500 - 150 - 120 - 5 = 225.
        lstSoundSetStuds.Columns(2).Width = lstSoundSetStuds.Width - lstSoundSetStuds.Columns(0).Width _
          - lstSoundSetStuds.Columns(1).Width - 5

    End Sub

    ''' <summary>
    ''' Rebuilds the temp-file tab from the accepted users with every row checked, showing when each
    ''' student last cleared its files.
    ''' </summary>
    Private Sub UpdateTempFilesStudlist()

        Dim list As New SortedList
        Dim oUser As clsUser

        list = APPMODEL.Controller.GetAcceptedUsers

        lstTempFilesStuds.Items.Clear()

        If list.Count = 0 Then Exit Sub

        For Each oUser In list.Values

            Dim oItem As New ListViewItem
            With oItem

                .Text = APPMODEL.Controller.GetStudentNameAddedWithSoundcardNr(oUser)
                .Tag = oUser
                .Checked = True

            End With

            Dim oSubItem As New ListViewItem.ListViewSubItem
            oSubItem.Text = oUser.Name
            oItem.SubItems.Add(oSubItem)

            '*** Temp file state: Last removed time ***
            oSubItem = New ListViewItem.ListViewSubItem
            ' The STM property holds a tick count; CType of a missing property gives 0, which
            ' leaves the status empty.
            Dim lTick As Long = CType(oUser.GetSTMProperty("TempFiles/Cleared"), Long)
            Dim sText As String = ""
            ' Ticks are turned back into a Date marked as local time and appended after the
            ' translated label.
            If lTick > 0 Then sText = LOCAL.Text("STUDSET_STATE_LASTREMOVED", "Last removed") & " " & Date.SpecifyKind(New Date(lTick), DateTimeKind.Local)
            oSubItem.Text = sText
            oItem.SubItems.Add(oSubItem)

            lstTempFilesStuds.Items.Add(oItem)

        Next

        lstTempFilesStuds.Columns(2).Width = lstTempFilesStuds.Width - lstTempFilesStuds.Columns(0).Width _
          - lstTempFilesStuds.Columns(1).Width - 5

    End Sub

    ''' <summary>
    ''' Rebuilds the log tab from the accepted users with an empty status column and no row checked,
    ''' so students must be chosen explicitly for collection.
    ''' </summary>
    Private Sub UpdateLogFilesStudlist()

        Dim list As New SortedList
        Dim oUser As clsUser

        list = APPMODEL.Controller.GetAcceptedUsers

        lstLogfilesStuds.Items.Clear()

        If list.Count = 0 Then Exit Sub

        For Each oUser In list.Values

            Dim oItem As New ListViewItem
            With oItem

                .Text = APPMODEL.Controller.GetStudentNameAddedWithSoundcardNr(oUser)
                .Tag = oUser

            End With

            Dim oSubItem As New ListViewItem.ListViewSubItem
            oSubItem.Text = oUser.Name
            oItem.SubItems.Add(oSubItem)

            ' The empty third sub-item must exist because StudentLogfilesStateChanged and
            ' btnCollectLogs_Click write to SubItems(2).
            oSubItem = New ListViewItem.ListViewSubItem With {.Text = ""}
            oItem.SubItems.Add(oSubItem)

            lstLogfilesStuds.Items.Add(oItem)

        Next

        lstLogfilesStuds.Columns(2).Width = lstLogfilesStuds.Width - lstLogfilesStuds.Columns(0).Width _
          - lstLogfilesStuds.Columns(1).Width - 5

    End Sub

    ''' <summary>
    ''' Sets or clears the check box of every row in the given list.
    ''' </summary>
    Private Sub ChangeListSelections(ByVal lst As ListView, ByVal value As Boolean)

        Dim oItem As New ListViewItem

        For Each oItem In lst.Items

            oItem.Checked = value

        Next

    End Sub

    '*** Called from GUI.vb when new sound setting is arrived from a remote workstation ***
    Public Sub StudentDeviceAssociationChanged(ByVal oStud As clsUser)

        ' Only this student's row and source entry are replaced, leaving other rows and their
        ' check states as they are.
        UpdateSoundSetStudlist(oStud)

    End Sub

    '*** Change the state of listviewitem according to the new state in STM ***
    Public Sub StudentTempFilesRemoved(ByVal oStud As Tutor400.clsUser)

        If oStud Is Nothing Then Exit Sub

        ' Reads the clear time the student published; a tick value of 0 leaves only the label text
        ' in the status.
        Dim lTick As Long = CType(oStud.GetSTMProperty("TempFiles/Cleared"), Long)
        Dim sText As String = ""
        If lTick > 0 Then sText = CType(Date.SpecifyKind(New Date(lTick), DateTimeKind.Local), String)
        Dim oItem As New ListViewItem
        For Each oItem In lstTempFilesStuds.Items

            ' Rows are matched by their clsUser Tag; the loop stops at the first match.
            If oItem.Tag.Equals(oStud) Then

                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_LASTREMOVED", "Last removed") & " " & sText
                Exit Sub

            End If

        Next

    End Sub

    ''' <summary>
    ''' Turns the LogfilesCollect/State a student published into status text on its log row; nothing
    ''' changes when the student or its state is missing or when no row carries that student.
    ''' </summary>
    Public Sub StudentLogfilesStateChanged(ByVal oStud As Tutor400.clsUser)

        If Not oStud Is Nothing Then

            Dim oState As Object = oStud.GetSTMProperty("LogfilesCollect/State")

            If Not oState Is Nothing Then

                Dim oItem As New ListViewItem
                For Each oItem In lstLogfilesStuds.Items

                    If oItem.Tag.Equals(oStud) Then

                        Select Case CType(oState, LogCollectState)

                            Case LogCollectState.Compressing

                                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_COMPRESSING", "Compressing...")

                            Case LogCollectState.Sending

                                ' While sending, the user object's transfer progress text is
                                ' appended.
                                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_SENDING", "Sending") & " " & oStud.FileTransferredText

                            Case LogCollectState.SendingComplete

                                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_FILEOK", "File ready")

                            Case LogCollectState.Exception

                                ' The exception text comes from a separate STM property published
                                ' by the student.
                                Dim sException As String = CType(oStud.GetSTMProperty("LogfilesCollect/Exception"), String)

                                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_EXCEPTION", "Exception:") & " " & sException

                        End Select

                        Exit Sub

                    End If

                Next

            End If

        End If

    End Sub

#Region "Querying sounddevice contents"

    '*** Querying of sounddev contents from selected students ***
    Private Sub QuerySoundSettingContents()

        Dim oUser As clsUser
        Dim oMsg As New GUICustomMessage.Message

        '*** Using hash because structure items do not fit as reference objects ***
        Dim oHash As New Hashtable
        ' A StudentSetting message whose Command asks each student to write its current setting
        ' into STM.
        oHash.Add("Command", SoundSettingCommand.SetCurrentContentToSTM)

        oMsg.Type = MessageType.StudentSetting
        oMsg.Data = oHash

        '*** Query content from all students ***
        For Each oItem As ListViewItem In lstSoundSetStuds.Items

            ' The chosen source is skipped. Before any source is picked the label Tag is Nothing,
            ' Equals(Nothing) is False, and every row is queried.
            If Not oItem.Tag.Equals(lblSoundSetSelectedWS.Tag) Then

                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_QUERYING", "Querying...")

                oUser = DirectCast(oItem.Tag, clsUser)

                APPLOG.WriteLine("<- Set sounddev assoc to STM ID: " & oUser.ID.ToString)

                ' The same message object is sent to each student in turn.
                MySTM.Statemanager.CommonOperations.SendObject( _
                  MySTM.Classroom, DirectCast(oUser.STMUser, IItem), oMsg)

            End If

        Next

    End Sub

#End Region

#End Region

#Region "Checking is there any checked items on selected listview"

    ''' <summary>
    ''' Shows an information box and returns False when no row is checked, so callers can simply
    ''' skip their work.
    ''' </summary>
    Private Function IsCheckedItems(ByVal lst As ListView) As Boolean

        If lst.CheckedItems.Count = 0 Then

            MessageBox.Show(LOCAL.Text("STUDSET_DLG_NO_SELECTIONS", "Please select some of the target workstations to continue."), Text, MessageBoxButtons.OK _
              , MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

            Return False

        Else

            Return True

        End If

    End Function

#End Region

#Region "Log file collect and compress"

    ''' <summary>
    ''' Starts an asynchronous zip of this application's log folder into a dated Tutor_ file in the
    ''' collection folder. The count is raised before the start so tmrDelay_Tick cannot see zero in
    ''' between; if the start fails it is lowered again at once and an error box shown, otherwise
    ''' ZippingComplete lowers it.
    ''' </summary>
    Private Sub CompressTutorLogs()

        Dim sToday As String = Date.Today.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        ' The name is Tutor_<yyyyMMdd>.zip, so a second collection on the same day replaces the
        ' first, because CompressDirectoryFiles deletes an existing target.
        Dim sTargetFileFullName As String = m_sLogfileCollectFolder & Path.DirectorySeparatorChar & "Tutor_" & sToday & ".zip"
        Dim oSourceDir As New DirectoryInfo(APPLOG.FilePath)
        Dim sException As String = ""

        ' Set before the asynchronous zip starts so that tmrDelay_Tick waits for it.
        ' ZippingComplete clears it again when the last running zip has finished.
        Threading.Interlocked.Increment(m_iCompressCount)
        m_bCompressing = True

        If Not CompressDirectoryFiles(oSourceDir, sTargetFileFullName, sException) Then

            ' The flag only drops when no other zip is still running.
            If Threading.Interlocked.Decrement(m_iCompressCount) <= 0 Then m_bCompressing = False
            ShowCompressExceptionmessage(sException)

        End If

    End Sub

    ''' <summary>
    ''' Same pattern as CompressTutorLogs for the study server's log folder under the Windows
    ''' directory's temp folder, written to a dated StudyServer_ file.
    ''' </summary>
    Private Sub CompressServerLogs()

        Dim sToday As String = Date.Today.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        Dim sTargetFileFullName As String = m_sLogfileCollectFolder & Path.DirectorySeparatorChar & "StudyServer_" & sToday & ".zip"
        ' SystemRoot is the Windows directory; a missing folder makes CompressDirectoryFiles
        ' return False without message text, so the error box shows only its heading.
        Dim oSourceDir As New DirectoryInfo(Environment.GetEnvironmentVariable("SystemRoot") & "\temp\Pridelio log files")
        Dim sException As String = ""

        Threading.Interlocked.Increment(m_iCompressCount)
        m_bCompressing = True

        If Not CompressDirectoryFiles(oSourceDir, sTargetFileFullName, sException) Then

            If Threading.Interlocked.Decrement(m_iCompressCount) <= 0 Then m_bCompressing = False
            ShowCompressExceptionmessage(sException)

        End If

    End Sub

    ''' <summary>
    ''' Public handler taking the wait dialog's result; it warns that some files may still be
    ''' incomplete and then passes the collection folder to clsProcessStarter whatever dlgResult is.
    ''' </summary>
    Public Sub WaitMessageClosed(ByVal dlgResult As DialogResult)

        MessageBox.Show(LOCAL.Text("STUDSET_DLG_FILESNOTREADY", _
            "Note: Collection folder will be opened, but some of the files may not be ready yet!") _
            , BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
            MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        Dim oProcessStarter As clsProcessStarter
        oProcessStarter = New clsProcessStarter(m_sLogfileCollectFolder)

    End Sub

    ''' <summary>
    ''' Shared by both compress paths and ZippingComplete; the detail follows the translated heading
    ''' after a blank line.
    ''' </summary>
    Private Sub ShowCompressExceptionmessage(ByVal sException As String)

        MessageBox.Show(LOCAL.Text("STUDSET_DLG_COMPRESSERR", "Compressing Tutor system log files failed") & ControlChars.CrLf & ControlChars.CrLf & sException, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK _
          , MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

    End Sub

    ''' <summary>
    ''' Returns True as soon as the zip has been started, not when it is finished; the outcome is
    ''' reported later to ZippingComplete. False means nothing was started and exceptionmsg holds
    ''' the reason, except for a missing source folder, which leaves it unchanged.
    ''' </summary>
    Private Function CompressDirectoryFiles(ByVal sourcedir As DirectoryInfo, ByVal targetfilefullname As String, ByRef exceptionmsg As String) As Boolean

        If Not sourcedir.Exists Then Return False

        Dim oTargetLogcollectFile As New FileInfo(targetfilefullname)

        ' An older zip with the same dated name is deleted first; a locked or protected file
        ' aborts with the exception's message.
        If oTargetLogcollectFile.Exists Then

            Try

                oTargetLogcollectFile.Delete()

            Catch ioex As IOException

                exceptionmsg = ioex.Message
                Return False

            Catch accessex As UnauthorizedAccessException

                exceptionmsg = accessex.Message
                Return False

            End Try

        End If
        Try

            APPLOG.WriteLine("Compressing folder contents  " & sourcedir.FullName & "  ZIP: " & targetfilefullname)
            ' The single source path is the folder itself, and ZippingComplete is passed as the
            ' completion callback.
            Dim oCompress As New NZip.CZip(targetfilefullname, "", New String() {sourcedir.FullName}, AddressOf ZippingComplete)
            oCompress.AsyncZip()
            Return True

        Catch coex As System.Exception

            ' Flags APPMODEL before logging; the message is then returned so the caller can show
            ' it.
            APPMODEL.OwnExceptionHandling = True
            LogException(coex)
            exceptionmsg = coex.Message
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Completion callback of every zip started by CompressDirectoryFiles: balances the increment
    ''' made before the start, and shows the error name when the result is not enNone.
    ''' </summary>
    Private Sub ZippingComplete(ByVal err As NCommon.TError, ByVal filename As String)

        ' Interlocked keeps the count consistent if callbacks for the Tutor and server zips
        ' overlap.
        If Threading.Interlocked.Decrement(m_iCompressCount) <= 0 Then m_bCompressing = False

        If Not err.Equals(NCommon.TError.enNone) Then

            ShowCompressExceptionmessage(err.ToString)

        End If

    End Sub

#End Region

#Region "GUI events"

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        DialogResult = DialogResult.OK
        Close()

    End Sub

#Region "mnuSoundSetSource_Click"
    ''' <summary>
    ''' Shared Click handler for every source menu item: remembers the chosen source by copying the
    ''' item's text and Tag to lblSoundSetSelectedWS, and enables copying.
    ''' </summary>
    Private Sub mnuSoundSetSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim oItem As MenuItem = DirectCast(sender, MenuItem)

        lblSoundSetSelectedWS.Text = oItem.Text
        lblSoundSetSelectedWS.Tag = oItem.Tag
        btnSoundSetCopy.Enabled = True
        lblSoundSetSelectedWS.ForeColor = Color.Black

        '*** Log ***
        APPLOG.WriteLine("Sounddev setting source set  ID: " & lblSoundSetSelectedWS.Text)

    End Sub
#End Region

#Region "TabSettings"

    ''' <summary>
    ''' Moves the shared buttons and target label onto the new page, positioned from the sound tab's
    ''' list and label, whose geometry the other lists share, then stretches the new page's status
    ''' column.
    ''' </summary>
    Private Sub tabSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles tabSettings.SelectedIndexChanged

        '*** Move buttons to left up corner ***

        btnSelectAllStuds.Location = New Point( _
                 lstSoundSetStuds.Left + lstSoundSetStuds.Width - btnSelectAllStuds.Width, _
                lblTargetStuds.Top + lblTargetStuds.Height - btnSelectAllStuds.Height)

        btnRemoveSelections.Location = New Point( _
            btnSelectAllStuds.Left - btnRemoveSelections.Width, btnSelectAllStuds.Top)

        btnRefresh.Location = New Point( _
            btnRemoveSelections.Left - btnRefresh.Width, btnRemoveSelections.Top)

        ' Changing Parent moves the control; the locations above are in tab-page coordinates,
        ' which all pages share.
        lblTargetStuds.Parent = tabSettings.SelectedTab
        btnSelectAllStuds.Parent = tabSettings.SelectedTab
        btnRemoveSelections.Parent = tabSettings.SelectedTab
        btnRefresh.Parent = tabSettings.SelectedTab

        Select Case tabSettings.SelectedIndex

            Case StudSetting.SoundSetting

                lstSoundSetStuds.Columns(2).Width = lstSoundSetStuds.Width - lstSoundSetStuds.Columns(0).Width _
                  - lstSoundSetStuds.Columns(1).Width - 5

            Case StudSetting.TempFiles

                lstTempFilesStuds.Columns(2).Width = lstTempFilesStuds.Width - lstTempFilesStuds.Columns(0).Width _
                  - lstTempFilesStuds.Columns(1).Width - 5

            Case StudSetting.LogFiles

                lstLogfilesStuds.Columns(2).Width = lstLogfilesStuds.Width - lstLogfilesStuds.Columns(0).Width _
                  - lstLogfilesStuds.Columns(1).Width - 5


        End Select

    End Sub

    ''' <summary>
    ''' Stretches all three status columns, not only the visible one, so hidden tabs are already
    ''' correct when shown.
    ''' </summary>
    Private Sub tabSettings_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tabSettings.SizeChanged

        If m_bFormLoaded Then

            lstSoundSetStuds.Columns(2).Width = lstSoundSetStuds.Width - lstSoundSetStuds.Columns(0).Width _
                - lstSoundSetStuds.Columns(1).Width - 5

            lstTempFilesStuds.Columns(2).Width = lstTempFilesStuds.Width - lstTempFilesStuds.Columns(0).Width _
                - lstTempFilesStuds.Columns(1).Width - 5

            lstLogfilesStuds.Columns(2).Width = lstLogfilesStuds.Width - lstLogfilesStuds.Columns(0).Width _
                - lstLogfilesStuds.Columns(1).Width - 5

        End If

    End Sub

#End Region

#Region "btnSelectAllStuds_ButtonMouseClick"

    ''' <summary>
    ''' Checks every row of the list on the current tab; btnRemoveSelections below does the reverse.
    ''' </summary>
    Private Sub btnSelectAllStuds_ButtonMouseClick(ByVal sender As Object) _
            Handles btnSelectAllStuds.ButtonMouseClick

        Select Case tabSettings.SelectedIndex

            Case StudSetting.SoundSetting

                ChangeListSelections(lstSoundSetStuds, True)

            Case StudSetting.TempFiles

                ChangeListSelections(lstTempFilesStuds, True)

            Case StudSetting.LogFiles

                ChangeListSelections(lstLogfilesStuds, True)

        End Select

    End Sub

#End Region

#Region "btnRemoveSelections_ButtonMouseClick"

    Private Sub btnRemoveSelections_ButtonMouseClick(ByVal sender As Object) _
        Handles btnRemoveSelections.ButtonMouseClick

        Select Case tabSettings.SelectedIndex

            Case StudSetting.SoundSetting

                ChangeListSelections(lstSoundSetStuds, False)

            Case StudSetting.TempFiles

                ChangeListSelections(lstTempFilesStuds, False)

            Case StudSetting.LogFiles

                ChangeListSelections(lstLogfilesStuds, False)

        End Select

    End Sub

#End Region

#Region "btnRefresh_ButtonMouseClick"

    ''' <summary>
    ''' On the sound tab, re-queries the students and arms tmrDelay to rebuild the list once replies
    ''' have had time to arrive; the other tabs just rebuild from current STM state.
    ''' </summary>
    Private Sub btnRefresh_ButtonMouseClick(ByVal sender As Object) _
        Handles btnRefresh.ButtonMouseClick

        Select Case tabSettings.SelectedIndex

            Case StudSetting.SoundSetting

                QuerySoundSettingContents()

                tmrDelay.Enabled = True

            Case StudSetting.TempFiles

                UpdateTempFilesStudlist()

            Case StudSetting.LogFiles

                UpdateLogFilesStudlist()

        End Select

    End Sub
#End Region

#Region "lstStuds Click events"

    '*** Click event for column headers ***
    Private Sub lstStuds_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
       Handles lstSoundSetStuds.ColumnClick, lstTempFilesStuds.ColumnClick, lstLogfilesStuds.ColumnClick

        '*** Get the list view where the column (header) has been clicked ***
        Dim list As ListView = CType(sender, ListView)

        '*** Set sorting order if the list is not sorted yet ***
        If list.Sorting = SortOrder.None Then list.Sorting = SortOrder.Descending

        '*** Sort the list view ***
        list.ListViewItemSorter = New clsListViewItemComparer(e.Column, list)

    End Sub

#End Region

#End Region

#Region "lnkSelectWS_MouseDown"
    ''' <summary>
    ''' Opens the source menu at the mouse position on the link with the current source checked;
    ''' with an empty menu it explains that a sound setting must be saved first.
    ''' </summary>
    Private Sub lnkSelectWS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles lnkSelectWS.MouseDown

        If mnuSources.MenuItems.Count = 0 Then

            MessageBox.Show(LOCAL.Text("STUDSET_DLG_NO_SS_FILE", "Any of the connected workstations does not have saved sound settings file. Please make sound settings with Sound Device Wizard first with one of the workstations.") _
              , Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        Else

            '*** Modify visible contents with checkboxes ***
            For Each oItem As MenuItem In mnuSources.MenuItems

                ' Before any choice the label Tag is Nothing, so every item is unchecked.
                If oItem.Tag.Equals(lblSoundSetSelectedWS.Tag) Then

                    oItem.Checked = True

                Else

                    oItem.Checked = False

                End If

            Next

            mnuSources.Show(lnkSelectWS, e.Location)

        End If

    End Sub

#End Region

#Region "btnSoundSetCopy_Click"
    ''' <summary>
    ''' Sends the source's SoundWizard/Content with ApplyNewValue to each checked row except the
    ''' source itself, marks those rows as copying and arms tmrDelay to rebuild the list.
    ''' </summary>
    Private Sub btnSoundSetCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnSoundSetCopy.Click

        If IsCheckedItems(lstSoundSetStuds) Then

            Dim sDevAss As String
            Dim oUser As clsUser = DirectCast(lblSoundSetSelectedWS.Tag, clsUser)

            ' The source comes from the label's Tag, which mnuSoundSetSource_Click set from the
            ' chosen menu item.
            sDevAss = CType(oUser.GetSTMProperty("SoundWizard/Content"), String)

            APPLOG.WriteLine("Copy sound settings")
            APPLOG.WriteLine("  Getting settings from " & oUser.ID & " SoundSettings: " & sDevAss)

            Dim oMsg As New GUICustomMessage.Message

            '*** Using hash because structure items do not fit as reference objects ***
            Dim oHash As New Hashtable

            oHash.Add("Content", sDevAss)
            oHash.Add("Command", SoundSettingCommand.ApplyNewValue)

            oMsg.Type = MessageType.StudentSetting
            oMsg.Data = oHash

            '*** Set contents to students ***
            For Each oItem As ListViewItem In lstSoundSetStuds.CheckedItems

                ' A source that is also checked is not sent its own setting.
                If Not oItem.Tag.Equals(lblSoundSetSelectedWS.Tag) Then

                    oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_COPYING", "Copying...")

                    Dim oStud As clsUser = DirectCast(oItem.Tag, clsUser)

                    APPLOG.WriteLine("<- Copy sounddev settings    ID: " & oStud.ID.ToString & "  From source: " & oUser.ID.ToString)

                    MySTM.Statemanager.CommonOperations.SendObject( _
                      MySTM.Classroom, DirectCast(oStud.STMUser, IItem), oMsg)

                End If

            Next

            ' After the delay tmrDelay_Tick rebuilds the list from the STM state the students have
            ' written.
            tmrDelay.Enabled = True

        End If

    End Sub

#End Region

#Region "tmrDelay_Tick"

    ''' <summary>
    ''' One-shot timer: disabled first and rearmed only while the log tab is still waiting, so the
    ''' sound and temp-file branches run once per arming. The branch follows the tab shown at tick
    ''' time, not the tab that armed it.
    ''' </summary>
    Private Sub tmrDelay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tmrDelay.Tick

        tmrDelay.Enabled = False

        Select Case tabSettings.SelectedIndex

            Case StudSetting.SoundSetting

                UpdateSoundSetStudlist()

            Case StudSetting.TempFiles

                UpdateTempFilesStudlist()

            Case StudSetting.LogFiles

                ' Polls every two seconds and opens the collection folder only once every checked
                ' row reports SendingComplete or Exception and no local compression is still running. A row
                ' with no state yet also keeps the timer going.
                For Each oItem As ListViewItem In lstLogfilesStuds.CheckedItems

                    ' Each row's Tag is the clsUser whose published state decides whether to keep
                    ' waiting.
                    Dim oState As Object = CType(oItem.Tag, clsUser).GetSTMProperty("LogfilesCollect/State")

                    If oState Is Nothing Then

                        tmrDelay.Enabled = True

                        Exit Sub

                    ElseIf CInt(oState) <> LogCollectState.SendingComplete AndAlso CInt(oState) <> LogCollectState.Exception Then

                        '*** Delay more if not completed ***
                        tmrDelay.Enabled = True

                        Exit Sub

                    End If

                Next

                ' Checked after the students, so the folder is handed over only when both the
                ' remote transfers and the local zips are done.
                If m_bCompressing OrElse m_iCompressCount > 0 Then

                    tmrDelay.Enabled = True

                    Exit Sub

                Else

                    '*** Close the please wait message ***
                    CloseWaitMessage(True)

                    Dim oProcessStarter As clsProcessStarter
                    ' Passes the collection folder to clsProcessStarter once everything is in.
                    oProcessStarter = New clsProcessStarter(m_sLogfileCollectFolder)

                End If

        End Select

    End Sub

#End Region

#Region "btnRemoveTempFiles_Click"
    ''' <summary>
    ''' Sends a RemoveTemporaryFiles message to each checked student, telling it whether to remove
    ''' its current log files too; rows show the removing text until StudentTempFilesRemoved
    ''' rewrites them.
    ''' </summary>
    Private Sub btnRemoveTempFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnRemoveTempFiles.Click

        If IsCheckedItems(lstTempFilesStuds) Then

            Dim oMsg As New GUICustomMessage.Message

            '*** Using hash because structure items do not fit as reference objects ***
            Dim oHash As New Hashtable
            oHash.Add("Logfiles", chkRemoveLogfiles.Checked)

            oMsg.Type = MessageType.RemoveTemporaryFiles
            oMsg.Data = oHash

            '*** Remove temp files at the student workstation ***
            For Each oItem As ListViewItem In lstTempFilesStuds.CheckedItems

                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_REMOVING", "Removing...")

                Dim oStud As clsUser = DirectCast(oItem.Tag, clsUser)

                APPLOG.WriteLine("<- Removing temp files       ID: " & oStud.ID.ToString & "  Remove log files: " & chkRemoveLogfiles.Checked.ToString)

                MySTM.Statemanager.CommonOperations.SendObject( _
                 MySTM.Classroom, DirectCast(oStud.STMUser, IItem), oMsg)

            Next

        End If

    End Sub
#End Region

#Region "btnCollectLogs_Click"
    ''' <summary>
    ''' Starts a collection from the checked students, this workstation, the study server, or any
    ''' mix. Students get a LogFilesCollect message naming the shared folder and the zip file to
    ''' write; local logs are zipped straight into the same folder. tmrDelay is armed at the end so
    ''' tmrDelay_Tick can close the wait message once everything is finished.
    ''' </summary>
    Private Sub btnCollectLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnCollectLogs.Click

        ' At least one student or one local option is required.
        If lstLogfilesStuds.CheckedItems.Count = 0 And Not chkCollectServer.Checked And Not chkCollectTutorLog.Checked Then

            MessageBox.Show(LOCAL.Text("STUDSET_DLG_NO_LOGSELECTIONS", "Please select some of the target workstations or this workstation options to continue.") _
              , Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

            Exit Sub

        End If

        ' Starts at a value other than Cancel, so the flow only stops if the confirmation below is
        ' cancelled.
        Dim oResult As DialogResult = MessageBoxButtons.OK
        Dim oMsg As GUICustomMessage.Message
        Dim oHash As Hashtable
        Dim sLogfileFullName As String
        Dim sToday As String = Date.Today.ToString("yyyyMMdd", CultureInfo.InvariantCulture)

        ' With no students checked only local logs are collected, which is confirmed first.
        If lstLogfilesStuds.CheckedItems.Count = 0 Then

            '*** Collecting from tutor only ***
            oResult = MessageBox.Show(LOCAL.Text("STUDSET_DLG_WSLOGSONLY", "Collect logs from this workstation only?") _
                  , Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        End If

        If oResult = DialogResult.Cancel Then Exit Sub

        ' The wait message stays up until tmrDelay_Tick calls CloseWaitMessage.
        ShowWaitMessage(LOCAL.Text("STUDSET_WAITCOLLECT", "Please, wait until collecting is ready..."), Me, True)

        Dim oDirArchive As New DirectoryInfo(m_sLogfileCollectFolder)

        '*** Create archive folder if not yet exists ***
        If Not oDirArchive.Exists Then

            oDirArchive.Create()

        End If

        '*** Collecting from all students (can include tutor also) ***
        If lstLogfilesStuds.CheckedItems.Count > 0 Then

            ' The number of checked students is handed to MySTM before any request goes out.
            MySTM.NumberOfCollectingStudents = lstLogfilesStuds.CheckedItems.Count

            '*** Share the log collection folder if not yet shared ***
            If m_sLogfileCollectShareName.Length = 0 Then

                ' Shared once per form lifetime; later collections reuse the share, and
                ' FormClosing removes it.
                m_sLogfileCollectShareName = "LogfileCollectShare"
                MySTM.ShareLogfileCollectionFolder(True, m_sLogfileCollectFolder, MySTM.Classroom, m_sLogfileCollectShareName)

            End If

            oMsg = New GUICustomMessage.Message
            For Each oItem As ListViewItem In lstLogfilesStuds.CheckedItems


                '*** Get status message (text itself otherwise translated before the change to initialized state ***
                oHash = New Hashtable
                ' A fresh Hashtable per student carries the share name and that student's own file
                ' name; the same Message object gets the new Data before each send.
                oHash.Add("ShareName", m_sLogfileCollectShareName)

                oMsg.Type = MessageType.LogFilesCollect
                oMsg.Data = oHash

                oItem.SubItems(2).Text = LOCAL.Text("STUDSET_STATE_REQUIRINGLOGS", "Requiring logs...")

                Dim oStud As clsUser = DirectCast(oItem.Tag, clsUser)

                ' The name is user name, date and row index: user Lab1 on row 2 gives
                ' Lab1_<yyyyMMdd>_2.zip, and the index keeps names apart when two rows share a
                ' user name.
                sLogfileFullName = oStud.Name & "_" & sToday & "_" & oItem.Index.ToString & ".zip"
                oHash.Add("LogfileName", sLogfileFullName)

                APPLOG.WriteLine("<- Requiring log files       ID: " & oStud.ID.ToString & " Logfile name: " & sLogfileFullName)

                MySTM.Statemanager.CommonOperations.SendObject( _
                 MySTM.Classroom, DirectCast(oStud.STMUser, IItem), oMsg)

            Next

        End If

        '*** Collect tutor log files ***
        If chkCollectTutorLog.Checked Then CompressTutorLogs()

        '*** Collect server log files ***
        If chkCollectServer.Checked Then CompressServerLogs()

        ' Armed even for a local-only collection, where tmrDelay_Tick finds no checked rows and
        ' waits only for the zips.
        tmrDelay.Enabled = True

    End Sub

#End Region

#Region "OpenLogfolder"

    ''' <summary>
    ''' Makes sure the collection folder exists, then passes it to clsProcessStarter, so the folder
    ''' can be opened before any collection has run.
    ''' </summary>
    Private Sub lnkOpenLogfolder_Click(sender As Object, e As EventArgs) Handles lnkOpenLogfolder.Click

        Dim oLogArchive As New DirectoryInfo(m_sLogfileCollectFolder)

        '*** Create archive folder if not yet exists ***
        If Not oLogArchive.Exists Then

            oLogArchive.Create()

        End If

        Dim oProcessStarter As clsProcessStarter
        oProcessStarter = New clsProcessStarter(m_sLogfileCollectFolder)


    End Sub

#End Region

End Class
