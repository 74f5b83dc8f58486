' Runs one step of a timed speaking test as a modal dialog. On load it reads the step from the
' assigned clsTEMInfo and shows one of four panels: institute details, an audio player, document
' distribution, or comment preparation. Button handlers move m_CurrentState from an ..._ON value
' to a follow-up value and raise PlayerCommandChanged, InternalStateChanged or
' DocumentStateChanged, so the owner does the actual playback, recording and document work. The
' one-second tmrAction counts reading, preparing and recording periods against durations copied
' from TEMInfo at load, and closes the dialog with OK when a recording period runs out. TEMInfo
' must be assigned before the form loads, and m_bFormClosable blocks user closing once a timed
' activity has started.
Option Strict Off
Option Explicit On
Imports GUICommon
Imports CMCCommon
Imports BrandPridelio.TutorCommon
Imports System.ComponentModel
Imports Logger

Public Class frmTEMView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into the form's ilstIcons image list, so these values must match the order of images
    ''' in that list.
    ''' </summary>
    Private Enum IconIndex
        PLAYER_PLAY = 0
        PLAYER_RECORD = 1
        PLAYER_STOP = 2
        PLAYER_PAUSE = 3
    End Enum

    ''' <summary>
    ''' Raised through PlayerCommandChanged; the form only announces commands and the listener
    ''' carries them out. Numbering starts at 1, so no command has the value 0.
    ''' </summary>
    Public Enum PlayerCommand
        StartPlay = 1
        PausePlay
        StopPlay
        StartRecord
        PauseRecord
        StopRecord
    End Enum

    ''' <summary>
    ''' Copied from m_TEMInfo.TestState on load and then advanced locally, for example
    ''' RETELL_FILE_ON becomes RETELL_PAUSED when recording starts. tmrAction_Tick treats the
    ''' ..._PAUSED values as "recording period running".
    ''' </summary>
    Private m_CurrentState As TEMActivity.TestState = TEMActivity.TestState.NOT_RUNNING
    ''' <summary>
    ''' Holds the step durations and, after OK in the institute step, the entered institute data
    ''' that the caller reads back.
    ''' </summary>
    Private m_TEMInfo As New clsTEMInfo
    ''' <summary>
    ''' Filled when a document file is launched; its FileShareNameWithPrefix is later used to check
    ''' each user's launch status and to close the file when reading ends.
    ''' </summary>
    Private m_DocumentInfo As New clsFileLaunchInfo
    ''' <summary>
    ''' Set False as soon as playback, reading or preparing starts, and back to True just before
    ''' every programmatic OK close; FormClosing reads it to cancel close attempts.
    ''' </summary>
    Private m_bFormClosable As Boolean = True

    ''' <summary>
    ''' Durations in seconds, because tmrAction ticks once per second. Only the durations for the
    ''' state being loaded are copied; the rest stay 0.
    ''' </summary>
    Private m_iRetellRecordTime As Integer
    Private m_iImpromptuRecordTime As Integer
    Private m_iImpromptuReadTime As Integer
    Private m_iDialogRecordTime As Integer
    Private m_iDialogReadTime As Integer
    Private m_iCommentRecordTime As Integer
    Private m_iCommentPrepareTime As Integer


    ''' <summary>
    ''' Raised with StartPlay, StopPlay, PausePlay, StartRecord, PauseRecord and StopRecord; no
    ''' handler here raises StartRecord twice for the same timed period.
    ''' </summary>
    Public Event PlayerCommandChanged(ByVal cmd As PlayerCommand)
    ''' <summary>
    ''' Raised once per document period, with the opened-state name, when reading time starts.
    ''' </summary>
    Public Event DocumentStateChanged(ByVal state As String)
    ''' <summary>
    ''' Raised only when comment preparation starts; the other state changes are kept internal.
    ''' </summary>
    Public Event InternalStateChanged(ByVal state As TEMActivity.TestState)

    ''' <summary>
    ''' Form.Close called from code also reports CloseReason.UserClosing, which is why each
    ''' programmatic close sets m_bFormClosable to True first. Other close reasons, such as
    ''' application shutdown, are never cancelled here.
    ''' </summary>
    Private Sub frmTEMView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            ' The institute step can always be closed by the user; every other state depends on
            ' m_bFormClosable.
            Select Case m_CurrentState
                Case TEMActivity.TestState.ENTER_INSTITUTE_INFO
                Case Else
                    e.Cancel = Not (m_bFormClosable)
            End Select

            If e.Cancel Then
                WriteStatus(LOCAL.Text("TEM_STATUS_CANNOT_CLOSE", "Cannot close while test is on"), True)
            Else
                ' Unchecking btnTalk runs btnTalk_CheckedChanged, which ends the session call and
                ' re-enables the panels, so an open call does not outlive the dialog. The handler
                ' only fires if the button was checked.
                btnTalk.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies branding, then lays out the panel for the current state. CultureChanged runs last
    ''' because the texts it writes also depend on the state.
    ''' </summary>
    Private Sub frmForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set default form appearance and common texts
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
        pnlTop.BackColor = pnlBottom.BackColor
        lblStatus.Text = ""
        ' Each tick of tmrAction counts as one second of the reading, preparing or recording
        ' period.
        tmrAction.Interval = 1000

        lblTitle.Location = New Point(20, 20)
        ' Later panel layouts place their panel at pnlTop.Height + 10, so this height must be set
        ' before any View... method runs.
        pnlTop.Height = lblInfoText.Top + lblInfoText.Height + 5

        btnTalk.Image = BRAND.ilstButtonIcons.Images(0)
        btnTalk.Visible = True

        ' Set view and texts according to the test state
        m_CurrentState = m_TEMInfo.TestState
        ' Only the institute, ..._ON, interpret and comment states build a view. The paused and
        ' finished states fall through with no layout change.
        Select Case m_CurrentState
            Case TEMActivity.TestState.ENTER_INSTITUTE_INFO

                ' Setting these texts fires txtInput_TextChanged and rebuilds txtCollectPath, but
                ' the stored CollectionFolder written below overwrites that until the user edits a
                ' field.
                txtInstName.Text = m_TEMInfo.InstituteName
                txtExamNr.Text = m_TEMInfo.TestNumber

                pnlPlayer.Visible = False
                pnlDocument.Visible = False
                pnlInstituteInfo.Visible = True

                pnlInstituteInfo.Location = New Point(20, pnlTop.Height + 10)
                txtCollectPath.Text = m_TEMInfo.CollectionFolder
                txtCollectPath.Enabled = False
                pnlInstituteInfo.Size = New Size(490, 200)
                ' Sizes the form so the visible panel, the bottom bar and a 50-pixel margin fit.
                ' The other views use the same formula.
                Me.Height = pnlInstituteInfo.Top + pnlInstituteInfo.Height + pnlBottom.Height + 50

                btnOK.Enabled = True
                ' Here the timer only performs the one-shot focus step in tmrAction_Tick.
                tmrAction.Enabled = True

            Case TEMActivity.TestState.RETELL_FILE_ON
                ' TEMInfo returns m_TEMInfo, so these reads come from the same object as the state
                ' above.
                m_iRetellRecordTime = TEMInfo.RetellRecordTime
                ViewPlayerControls()

            Case TEMActivity.TestState.IMPROMPTU_ON
                m_iImpromptuReadTime = TEMInfo.ImpromptuReadTime
                m_iImpromptuRecordTime = TEMInfo.ImpromptuRecordTime
                ViewDocumentControls()

            Case TEMActivity.TestState.DIALOG_ON
                m_iDialogReadTime = TEMInfo.DialogReadTime
                m_iDialogRecordTime = TEMInfo.DialogRecordTime
                ViewDocumentControls()

            ' Interpreting steps copy no durations because they are not timed; they end when the
            ' user clicks OK.
            Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                ViewPlayerControls()

            Case TEMActivity.TestState.MAKE_COMMENT
                m_iCommentPrepareTime = TEMInfo.CommentPrepareTime
                m_iCommentRecordTime = TEMInfo.CommentRecordTime
                ViewCommentControls()

            Case TEMActivity.TestState.RETELL_PAUSED
                ' ' N/A 

            Case TEMActivity.TestState.RETELL_FINISHED
                ' ' N/A 

            Case TEMActivity.TestState.INTERPRET_E2C_PAUSED
                ' ' N/A 

            Case TEMActivity.TestState.INTERPRET_C2E_PAUSED
                ' ' N/A 
        End Select

        Me.CultureChanged()

    End Sub

    ''' <summary>
    ''' Must be set before Load, which reads TestState from it. Replacing it after load does not
    ''' re-run the layout.
    ''' </summary>
    Public Property TEMInfo() As clsTEMInfo
        Get
            Return m_TEMInfo
        End Get
        Set(ByVal Value As clsTEMInfo)
            m_TEMInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the local state, which can differ from TEMInfo.TestState once recording or preparing
    ''' has started.
    ''' </summary>
    Public ReadOnly Property State() As TEMActivity.TestState
        Get
            Return m_CurrentState
        End Get
    End Property

    ''' <summary>
    ''' Rewrites only texts and tooltips, not layout, so it can be called again after a language
    ''' change. In the document states it also calls UpdateDocControls, which re-evaluates which
    ''' buttons are enabled.
    ''' </summary>
    Public Sub CultureChanged()
        ' Set common texts
        Me.Text = m_TEMInfo.TestName

        btnOK.Text = LOCAL.Text("TEM_BTN_OK", "OK")
        btnCancel.Text = LOCAL.Text("TEM_BTN_CANCEL", "Cancel")
        btnTalk.Text = LOCAL.Text("TEM_BTN_TALK", "Talk")
        ttip.SetToolTip(btnTalk, LOCAL.Text("TEM_TTIP_TALK", "Talk to the participants"))

        ' Set state-specific texts
        Select Case m_CurrentState
            Case TEMActivity.TestState.ENTER_INSTITUTE_INFO
                lblTitle.Text = LOCAL.Text("TEM_INST_TITLE", "Entering institution information")
                lblInfoText.Text = LOCAL.Text("TEM_INST_INFO", "Enter required test information and click OK button to continue.")
                lblInstNameCaption.Text = LOCAL.Text("TEM_UNINAME", "University name")
                lblExamNrCaption.Text = LOCAL.Text("TEM_EXAMNR", "Exam number")
                lblCollectPath.Text = LOCAL.Text("TEM_COLL_FOLDER", "Collection folder")

            Case TEMActivity.TestState.RETELL_FILE_ON
                lblTitle.Text = LOCAL.Text("TEM_RETELL_TITLE", "Retelling the story")
                lblInfoText.Text = LOCAL.Text("TEM_RETELL_INFO", "Play the test file first. After listening the file start the recording. Participant recordings are automatically collected after the recording.")
                lblPlayerPlay.Text = LOCAL.Text("TEM_LISTEN_FILE", "Listen the test file")
                btnPlayerPlay.Text = LOCAL.Text("TEM_BTN_PLAY", "PLAY")
                lblPlayerRecord.Text = LOCAL.Text("TEM_REC_RESPONSE", "Record participant's response")
                btnPlayerRecord.Text = LOCAL.Text("TEM_BTN_RECORD", "RECORD")

            Case TEMActivity.TestState.IMPROMPTU_ON, TEMActivity.TestState.DIALOG_ON
                lblInfoText.Text = LOCAL.Text("TEM_DOC_INFO", "Select the type of the document first. Then distribute the document to participants. When the reading time has ended start the recording. Participant recordings are automatically collected after the recording.")
                rbDocFile.Text = LOCAL.Text("TEM_RB_FILE", "Document file")
                ttip.SetToolTip(rbDocFile, LOCAL.Text("TEM_TTIP_FILE", "Document will be launched to participants"))
                rbDocManual.Text = LOCAL.Text("TEM_RB_MANUAL", "Manually distributed paper document")
                ttip.SetToolTip(rbDocManual, LOCAL.Text("TEM_TTIP_MANUAL", "Document will be distributed to participants by hand"))
                gbDocument.Text = LOCAL.Text("TEM_GB_DOC", "Document type")
                btnDocument.Text = LOCAL.Text("TEM_BTN_BROWSE", "Browse")
                ttip.SetToolTip(btnDocument, LOCAL.Text("TEM_TTIP_BROWSE", "Opens view for Tutor to select a document for the test"))
                ttip.SetToolTip(btnPreview, LOCAL.Text("TEM_TTIP_PREVIEW", "Preview the document"))
                btnDocumentRead.Text = LOCAL.Text("TEM_BTN_START_UC", "START")
                lblDocumentRecord.Text = LOCAL.Text("TEM_REC_RESPONSE", "Record participant's response")
                btnDocumentRecord.Text = LOCAL.Text("TEM_BTN_RECORD", "RECORD")
                UpdateDocControls()

                ' The shared document texts are set first, and only the title differs between
                ' impromptu and dialogue.
                If m_CurrentState.Equals(TEMActivity.TestState.IMPROMPTU_ON) Then
                    lblTitle.Text = LOCAL.Text("TEM_IMPROMPTU", "Impromptu speech")
                End If

                If m_CurrentState.Equals(TEMActivity.TestState.DIALOG_ON) Then
                    lblTitle.Text = LOCAL.Text("TEM_DIALOG", "Dialogue")
                End If

            Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                If m_CurrentState.Equals(TEMActivity.TestState.INTERPRET_E2C) Then
                    lblTitle.Text = LOCAL.Text("TEM_ENCH_TITLE", "Interpreting from English to Chinese")
                End If
                If m_CurrentState.Equals(TEMActivity.TestState.INTERPRET_C2E) Then
                    lblTitle.Text = LOCAL.Text("TEM_CHEN_TITLE", "Interpreting from Chinese to English")
                End If

                lblInfoText.Text = LOCAL.Text("TEM_INTERPRET_INFO", "Play the test file and record the student interpretations according to the TEM8 procedure. Click OK button when ready.")
                lblPlayerPlay.Text = LOCAL.Text("TEM_PLAY_FILE", "Play the test file")
                btnPlayerPlay.Text = LOCAL.Text("TEM_BTN_PLAY", "PLAY")
                lblPlayerRecord.Text = LOCAL.Text("TEM_REC_INTERPRETATION", "Record participant's interpretation")
                btnPlayerRecord.Text = LOCAL.Text("TEM_BTN_RECORD", "RECORD")

            Case TEMActivity.TestState.MAKE_COMMENT
                lblTitle.Text = LOCAL.Text("TEM_COMMENT_TITLE", "Making comments of a topic")
                lblInfoText.Text = LOCAL.Text("TEM_COMMENT_INFO", "Give a topic to the students and start the preparing time. When the preparing period ends start the recording period.")
                lblCommentPrepare.Text = LOCAL.Text("TEM_PREPARE_TIME", "Preparing time")
                btnCommentPrepare.Text = LOCAL.Text("TEM_BTN_START_UC", "START")
                lblCommentRecord.Text = LOCAL.Text("TEM_REC_RESPONSE", "Record participant's response")
                btnCommentRecord.Text = LOCAL.Text("TEM_BTN_RECORD", "RECORD")

            ' These states have no panel of their own, so they get no state-specific texts.
            Case TEMActivity.TestState.RETELL_PAUSED
            Case TEMActivity.TestState.RETELL_FINISHED
            Case TEMActivity.TestState.INTERPRET_E2C_PAUSED
            Case TEMActivity.TestState.INTERPRET_C2E_PAUSED

        End Select
    End Sub

#Region "PRIVATE FUNCTIONS"
    ''' <summary>
    ''' Convenience overload that auto-clears the message via tmrStatus.
    ''' </summary>
    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean)
        WriteStatus(sText, bHilight, True)                              ' Default is that status TextBox is cleared automatically
    End Sub

    ''' <summary>
    ''' Stops tmrStatus first so that a clear still pending from an earlier message cannot erase
    ''' this one. The timer is restarted only for non-empty text with auto-clear requested. Refresh
    ''' paints the label at once, even while the UI thread is busy.
    ''' </summary>
    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)
        If APPMODEL.ApplicationShuttingDown Then
            Exit Sub    ' now harmful activities
        End If

        tmrStatus.Enabled = False
        Me.lblStatus.Text = sText
        If bHilight Then
            Me.lblStatus.ForeColor = Color.Red
        Else
            Me.lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly Then
                tmrStatus.Enabled = True
            End If
        End If

        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Formats seconds as m:ss using only the minutes and seconds parts: 95 gives "1:35", and 3725
    ''' gives "2:05" because the hour part is dropped. The tick handlers never pass less than 0,
    ''' which gives "0:00".
    ''' </summary>
    Private Function GetTimeLeftString(ByVal iSeconds As Integer) As String
        Dim timeLeft As TimeSpan = TimeSpan.FromSeconds(iSeconds)
        Return timeLeft.Minutes.ToString() + ":" + timeLeft.Seconds.ToString.PadLeft(2, Convert.ToChar("0"))
    End Function

    ''' <summary>
    ''' Returns True and sets sSelectedFile only when a file is picked and accepted; every rejection
    ''' or cancel returns False and leaves sSelectedFile as it was.
    ''' </summary>
    Private Function SelectDocument(ByVal sDefaultFile As String, ByRef sSelectedFile As String) As Boolean
        Dim dlgOpenFile As New System.Windows.Forms.OpenFileDialog
        Dim sFilter As String
        Dim iFiles As Integer
        sFilter = LOCAL.Text("ACT_DLG_DOCFILES", "Document Files") & " (*.TXT;*.RTF;*.DOC;*.DOCX)|*.TXT;*.RTF;*.DOC;*.DOCX|" & LOCAL.Text("SES_DLG_PREVIEW_ALL", "All files") & " (*.*)|*.*"

        sDefaultFile = ""        ' set default file name empty

        ' Default sSharedHWFolder to User document folder
        dlgOpenFile.InitialDirectory = APPMODEL.TutorPreference.DocumentFolder
        dlgOpenFile.Title = LOCAL.Text("TEM_DLG_SELECTDOC", "Select document")
        dlgOpenFile.FileName = sDefaultFile                             ' Give default file name, if exists.
        dlgOpenFile.Multiselect = False                                 ' Multiselect not supported
        dlgOpenFile.Filter = sFilter
        ' The dialog itself refuses names of files that do not exist, so an accepted path pointed
        ' to an existing file when it was picked.
        dlgOpenFile.CheckFileExists = True                              ' Check that specified files exist on disc. 

        ' Any result other than Cancel is treated as a selection.
        If dlgOpenFile.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            iFiles = dlgOpenFile.FileNames.GetLength(0)
            ' A nonzero count is treated as True, so a single selected file passes.
            If iFiles Then

                ' Make sure tutor has selected a UNC path file
                Dim sFolderName As String = ""
                ' When FileLaunchMode equals 0, the file's folder must pass
                ' clsAppController.IsUNCPath, so participants can reach it over the network.
                ' Otherwise the file is rejected with a warning. Other modes skip this check.
                If (APPMODEL.FileLaunchMode.Equals(0)) Then
                    Dim infoSelectedFile As System.IO.FileInfo = New System.IO.FileInfo(CStr(dlgOpenFile.FileNames(0)))
                    If (clsAppController.IsUNCPath(infoSelectedFile.Directory.FullName, sFolderName) = False) Then
                        MessageBox.Show(LOCAL.Text("ACT_DLG_FOLDER_ERR", "Selected file cannot be accepted, because students does not have access to the selected file's folder.") & " " & _
                                          LOCAL.Text("ACT_DLG_SELECTFROM_SERVER", "Please select file(s) from shared network folder.") & vbNewLine & vbNewLine & _
                                          LOCAL.Text("ACT_DLG_FOLDER", "Folder: ") & " " & infoSelectedFile.Directory.FullName, _
                                          BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                        SelectDocument = False
                        Exit Function
                    End If
                End If

                ' With Multiselect off, FileName is the same path as FileNames(0).
                sSelectedFile = dlgOpenFile.FileName                            ' Return the selected file's name

                SelectDocument = True
                Exit Function
            End If
        End If

        SelectDocument = False

    End Function

    ''' <summary>
    ''' Opens the file on the tutor's own machine through its shell association, which backs the
    ''' preview button. Only Win32Exception is caught, for example when no program is associated;
    ''' that case returns False after logging and showing the error. Other exceptions propagate to
    ''' the caller.
    ''' </summary>
    Private Function OpenFile(ByVal fi As System.IO.FileInfo) As Boolean
        Try
            APPLOG.WriteLine("Opening file: " & fi.FullName)
            System.Diagnostics.Process.Start(fi.FullName)
            WriteStatus(LOCAL.Text("HW_STATUS_FILE_OPENED", "File opened"), False)
            Return True
        Catch Win32ex As Win32Exception
            APPLOG.WriteLine(MessageLevel.Err, "Opening file failed. File: " & fi.FullName)
            ' The flag is set before LogException is called, as the logging call follows it.
            APPMODEL.OwnExceptionHandling = True
            LogException(Win32ex)
            MessageBox.Show(LOCAL.Text("SESFILES_OPEN_FILE_FAILED", "Opening file failed.") & vbNewLine & _
                            Win32ex.Message & vbNewLine & vbNewLine & fi.Name, _
                            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Derives the document controls from the two radio buttons and from lblDocument.Text, which
    ''' doubles as the selected file path. With neither option checked, btnDocumentRead keeps its
    ''' current Enabled state and the label shows the "not selected" text. Manual enables reading at
    ''' once; File enables it only once a path is present.
    ''' </summary>
    Private Sub UpdateDocControls()
        btnDocument.Visible = rbDocFile.Checked
        btnPreview.Visible = rbDocFile.Checked
        lblDocument.Visible = rbDocFile.Checked
        ' Preview needs both the file option and a chosen path; an empty label keeps it disabled.
        btnPreview.Enabled = rbDocFile.Checked And (lblDocument.Text.Length > 0)

        lblDocumentRead.Text = LOCAL.Text("TEM_DOCTYPE_NOTSET", "Document distribution type not selected")

        If (rbDocManual.Checked) Then
            lblDocumentRead.Text = LOCAL.Text("TEM_DISTRIBUTE_DOC", "Distribute the document and start the reading period")
            btnDocumentRead.Enabled = True
        End If

        If (rbDocFile.Checked) Then
            btnDocumentRead.Enabled = lblDocument.Text.Length > 0
            lblDocumentRead.Text = LOCAL.Text("TEM_LAUNCH_DOC", "Launch the document and start the reading period")
        End If
    End Sub

    ''' <summary>
    ''' Shared end point of both distribution paths: immediately for manual, or after
    ''' tmrDocumentLaunch sees every user has the file. It shows the full reading time, locks the
    ''' document-type group and starts tmrAction, which counts the reading period in the
    ''' IMPROMPTU_ON or DIALOG_ON branch.
    ''' </summary>
    Private Sub DocumentLaunched()
        RaiseEvent DocumentStateChanged(CMCCommon.CMCCommonDefs.RROBJ_DOCSTATE_NAME_OPENED)
        btnDocumentRead.Enabled = False

        Dim sTimeLeft As String = ""
        If m_CurrentState.Equals(TEMActivity.TestState.IMPROMPTU_ON) Then
            ' Reads m_TEMInfo directly; these are the same values Load copied into the
            ' m_i...ReadTime fields the tick counts against.
            sTimeLeft = GetTimeLeftString(m_TEMInfo.ImpromptuReadTime)
        End If
        If m_CurrentState.Equals(TEMActivity.TestState.DIALOG_ON) Then
            sTimeLeft = GetTimeLeftString(m_TEMInfo.DialogReadTime)
        End If

        lblDocumentReadStatus.Text = LOCAL.Text("TEM_STATUS_READING_LEFT", "Reading time left:") & "   " & sTimeLeft
        ' Locking the group keeps rbDocFile.Checked as it was at launch, which tmrAction_Tick
        ' relies on to decide whether the launched file must be closed.
        gbDocument.Enabled = False

        If rbDocFile.Checked Then
            ' The third argument False keeps this message on screen instead of letting tmrStatus
            ' clear it.
            WriteStatus(LOCAL.Text("TEM_STATUS_DOC_LAUNCHED", "Document launched"), False, False)
        End If

        tmrAction.Enabled = True
    End Sub

    ''' <summary>
    ''' Resets the document view to a clean start: no type chosen, no file, every timed button
    ''' unchecked and disabled. The user must pick a distribution type before anything else is
    ''' possible.
    ''' </summary>
    Private Sub ViewDocumentControls()
        pnlPlayer.Visible = False
        pnlInstituteInfo.Visible = False
        pnlComment.Visible = False
        pnlDocument.Visible = True

        pnlDocument.Location = New Point(20, pnlTop.Height + 10)
        pnlDocument.Size = New Size(490, 300)
        gbDocument.Enabled = True                   ' Enable group conaining document type options
        btnPreview.Text = ""
        ' Takes the preview icon from the brand image list, so that list must hold an image at
        ' this index.
        btnPreview.Image = BRAND.ilstButtonIcons.Images(61)
        btnDocumentRecord.Image = ilstIcons.Images(IconIndex.PLAYER_RECORD)
        btnCancel.Visible = False
        btnOK.Enabled = False                       ' Disable OK button. OK is always enabled when period ends.
        ' Setting an already-unchecked option to False raises no CheckedChanged, so
        ' UpdateDocControls is not triggered here; the visibility lines below set the matching
        ' state directly.
        rbDocFile.Checked = False
        rbDocManual.Checked = False
        lblDocument.Text = ""
        lblDocumentReadStatus.Text = ""
        lblDocumentRecordStatus.Text = ""
        btnDocumentRead.Enabled = False             ' Start button is enabled, when document is selected
        btnDocumentRead.Checked = False
        btnDocumentRecord.Enabled = False           ' Record button is enabled only after document has been distributed
        btnDocumentRecord.Checked = False

        lblDocument.Visible = False
        btnDocument.Visible = False
        btnPreview.Visible = False

        Me.Height = pnlDocument.Top + pnlDocument.Height + pnlBottom.Height + 50
    End Sub

    ''' <summary>
    ''' Prepares the player view used by retelling and both interpreting steps. Record stays
    ''' disabled until playback is stopped (retell) or paused (interpret).
    ''' </summary>
    Private Sub ViewPlayerControls()
        lblPlayerPlayStatus.Text = LOCAL.Text("TEM_STATUS_PLAYFILE", "Click PLAY to start playing the test file")
        lblPlayerRecordStatus.Text = ""

        pnlInstituteInfo.Visible = False
        pnlDocument.Visible = False
        pnlComment.Visible = False

        btnPlayerPlay.Image = ilstIcons.Images(IconIndex.PLAYER_PLAY)
        pnlPlayer.Visible = True
        pnlPlayer.Location = New Point(20, pnlTop.Height + 10)
        pnlPlayer.Size = New Size(490, 180)
        btnPlayerRecord.Enabled = False
        btnPlayerRecord.Image = ilstIcons.Images(IconIndex.PLAYER_RECORD)
        btnCancel.Visible = False
        btnOK.Enabled = False                       ' Disable OK button. OK is always enabled when period ends.
        Me.Height = pnlPlayer.Top + pnlPlayer.Height + pnlBottom.Height + 50

    End Sub

    ''' <summary>
    ''' Prepares the comment view: only START is usable, and RECORD is enabled by tmrAction_Tick
    ''' when the preparing period ends.
    ''' </summary>
    Private Sub ViewCommentControls()

        lblCommentPrepareStatus.Text = LOCAL.Text("TEM_STATUS_START_PREPARING", "Click START to start the preparing time")
        lblCommentRecordStatus.Text = ""

        pnlInstituteInfo.Visible = False
        pnlDocument.Visible = False
        pnlPlayer.Visible = False

        pnlComment.Visible = True
        pnlComment.Location = New Point(20, pnlTop.Height + 10)
        pnlComment.Size = New Size(490, 160)
        btnCommentRecord.Enabled = False
        btnCommentRecord.Image = ilstIcons.Images(IconIndex.PLAYER_RECORD)

        btnCommentPrepare.Enabled = True
        btnCancel.Visible = False
        btnOK.Enabled = False                       ' Disable OK button. OK is always enabled when period ends.
        Me.Height = pnlComment.Top + pnlComment.Height + pnlBottom.Height + 50

    End Sub
#End Region

    ''' <summary>
    ''' The timer is not stopped here, so it keeps firing. A later message written with auto-clear
    ''' off survives only because WriteStatus disables the timer before writing.
    ''' </summary>
    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        lblStatus.Text = ""
    End Sub

    ''' <summary>
    ''' Views for the timed steps hide this button, so in practice it is reachable in the institute
    ''' step, where FormClosing never cancels.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()                                        ' Close dialog 
    End Sub

    ''' <summary>
    ''' Validates or finishes the current step before closing with OK. The institute step requires
    ''' both fields, and the interpreting steps refuse while playback or recording is active.
    ''' Clearing m_bFormClosable first makes sure FormClosing lets the programmatic close through.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Handle test special cases before exiting
        Select Case m_CurrentState

            ' Check institute info before closing
            Case TEMActivity.TestState.ENTER_INSTITUTE_INFO

                ' Whitespace-only input is rejected, but the untrimmed text is what gets stored
                ' below.
                If txtInstName.Text.Trim.Length = 0 Then
                    MessageBox.Show(LOCAL.Text("TEM_DLG_UNINAME_ERR", "University name has to be given before test can continue."), _
                                    BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    txtInstName.Focus()
                    Exit Sub
                End If

                If txtExamNr.Text.Trim.Length = 0 Then
                    MessageBox.Show(LOCAL.Text("TEM_DLG_EXAMNR_ERR", "Exam number has to be given before test can continue."), _
                                    BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    txtExamNr.Focus()
                    Exit Sub
                End If

                ' Save data to class
                m_TEMInfo.InstituteName = txtInstName.Text
                m_TEMInfo.TestNumber = txtExamNr.Text
                ' txtCollectPath is disabled for editing and kept in sync by txtInput_TextChanged,
                ' so this stores the derived path.
                m_TEMInfo.CollectionFolder = txtCollectPath.Text

            ' Do not allow closing while file is playing
            Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                ' Recording must already be paused, which also re-enabled OK, so the StopRecord
                ' raised next ends a paused recording.
                If btnPlayerPlay.Checked Or btnPlayerRecord.Checked Then
                    MessageBox.Show(LOCAL.Text("TEM_DLG_CLOSING_DENIED", "Closing is not allowed while test file is playing or recording is on!"), _
                                    BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    Exit Sub
                Else
                    ' Stop recording before closing,stopping playing should be implicit
                    RaiseEvent PlayerCommandChanged(PlayerCommand.StopRecord)
                End If

        End Select

        ' Close form with proper result
        m_bFormClosable = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()                                              ' Close dialog
    End Sub

    ''' <summary>
    ''' Rebuilds the collection path on every keystroke in either field. For example, a base of "X",
    ''' institute "Uni" and exam "12" give "X\Uni_12"; an empty field still leaves the underscore.
    ''' </summary>
    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInstName.TextChanged, txtExamNr.TextChanged
        txtCollectPath.Text = APPMODEL.StudentFilesCollectionPath & System.IO.Path.DirectorySeparatorChar & txtInstName.Text & "_" & txtExamNr.Text
    End Sub

#Region "PLAYER CONTROL"

    ''' <summary>
    ''' In retelling this is a play/stop toggle allowing one listen: once stopped, play is disabled
    ''' and record is enabled. In interpreting it toggles play and pause, and record is enabled only
    ''' while playback is paused.
    ''' </summary>
    Private Sub btnPlayerPlay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlayerPlay.CheckedChanged
        If btnPlayerPlay.Checked Then
            ' From the first play onward, user closing is blocked until a programmatic OK close.
            m_bFormClosable = False
            ' Hiding Talk once an activity starts means a session call cannot begin mid-test.
            btnTalk.Visible = False
            Select Case m_CurrentState
                Case TEMActivity.TestState.RETELL_FILE_ON
                    RaiseEvent PlayerCommandChanged(PlayerCommand.StartPlay)
                    lblPlayerPlayStatus.Text = LOCAL.Text("TEM_STATUS_PLAYING_FILE", "Playing the test file... Click STOP when done")
                    btnPlayerPlay.Text = LOCAL.Text("TEM_BTN_STOP", "STOP")
                    btnPlayerPlay.Image = ilstIcons.Images(IconIndex.PLAYER_STOP)

                Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                    RaiseEvent PlayerCommandChanged(PlayerCommand.StartPlay)
                    lblPlayerPlayStatus.Text = LOCAL.Text("TEM_STATUS_PLAYING_FILE", "Playing the test file...")
                    btnPlayerPlay.Text = LOCAL.Text("TEM_BTN_PAUSE", "PAUSE")
                    btnPlayerPlay.Image = ilstIcons.Images(IconIndex.PLAYER_PAUSE)
                    btnPlayerRecord.Enabled = False
            End Select
        Else
            ' Unchecked / stopped / paused
            Select Case m_CurrentState
                Case TEMActivity.TestState.RETELL_FILE_ON
                    RaiseEvent PlayerCommandChanged(PlayerCommand.StopPlay)
                    btnPlayerRecord.Enabled = True
                    btnPlayerPlay.Enabled = False
                    lblPlayerPlayStatus.Text = LOCAL.Text("TEM_STATUS_LISTENING_DONE_REC", "Listening done. Start the recording now.")

                Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                    RaiseEvent PlayerCommandChanged(PlayerCommand.PausePlay)
                    lblPlayerPlayStatus.Text = LOCAL.Text("TEM_STATUS_PLAYING_PAUSED", "Playing paused")
                    btnPlayerPlay.Text = LOCAL.Text("TEM_BTN_CONTINUE", "CONTINUE")
                    btnPlayerPlay.Image = ilstIcons.Images(IconIndex.PLAYER_PLAY)
                    btnPlayerRecord.Enabled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Retelling starts a single timed recording and hands it to tmrAction. Interpreting recording
    ''' is untimed and alternates with playback: play is disabled while recording, and unchecking
    ''' pauses the recording and enables OK.
    ''' </summary>
    Private Sub btnPlayerRecord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlayerRecord.CheckedChanged
        If btnPlayerRecord.Checked Then
            ' START RECORDING: INTERPRET REQUESTED
            m_bFormClosable = False
            btnTalk.Visible = False
            Select Case m_CurrentState
                Case TEMActivity.TestState.RETELL_FILE_ON
                    lblPlayerPlayStatus.Text = LOCAL.Text("TEM_STATUS_LISTENING_DONE", "Listening done")
                    lblPlayerRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & (GetTimeLeftString(m_iRetellRecordTime))
                    ' Disabling record right after checking it makes the retell recording a single
                    ' take. This is also why the Else branch below has no retell case.
                    btnPlayerRecord.Enabled = False
                    ' The state is switched before the timer starts, so the first tick already
                    ' falls into the RETELL_PAUSED recording branch.
                    m_CurrentState = TEMActivity.TestState.RETELL_PAUSED
                    tmrAction.Enabled = True
                    RaiseEvent PlayerCommandChanged(PlayerCommand.StartRecord)

                Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                    btnPlayerPlay.Enabled = False
                    lblPlayerRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING", "Recording... ")
                    RaiseEvent PlayerCommandChanged(PlayerCommand.StartRecord)
            End Select
        Else
            ' PAUSE RECORDING: INTERPRET REQUESTED
            Select Case m_CurrentState
                Case TEMActivity.TestState.INTERPRET_E2C, TEMActivity.TestState.INTERPRET_C2E
                    btnPlayerPlay.Enabled = True
                    lblPlayerRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_PAUSED", "Recording paused")
                    RaiseEvent PlayerCommandChanged(PlayerCommand.PauseRecord)
                    ' OK becomes available only after a recording pause, so btnOK_Click in the
                    ' interpreting states never meets an active recording unless playback was
                    ' resumed.
                    btnOK.Enabled = True
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Counts one second per tick for whichever period matches m_CurrentState. Static counters
    ''' persist across ticks and reset to 0 only when their period completes. A period ends on the
    ''' tick where elapsed exceeds its duration: with 60 seconds, ticks 1 to 60 show "0:59" down to
    ''' "0:00", and tick 61 ends it.
    ''' </summary>
    Private Sub tmrAction_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAction.Tick
        Static iRetellRecordElapsed As Integer
        Static iImpromptuRecordElapsed As Integer
        Static iImpromptuReadElapsed As Integer
        Static iDialogRecordElapsed As Integer
        Static iDialogReadElapsed As Integer
        Static iCommentRecordElapsed As Integer
        Static iCommentPrepareElapsed As Integer

        Select Case m_CurrentState

            ' Move cursor into the first field automatically
            Case TEMActivity.TestState.ENTER_INSTITUTE_INFO
                ' Runs on the first tick, after the form is shown, where Focus can take effect,
                ' and then turns the timer off.
                tmrAction.Enabled = False       ' Only execute one time
                txtInstName.Focus()
                txtInstName.SelectAll()

            Case TEMActivity.TestState.RETELL_PAUSED
                iRetellRecordElapsed += 1

                ' Retell recording time is over: the dialog closes with OK. The owner receives no
                ' StopRecord from this path.
                If iRetellRecordElapsed > m_iRetellRecordTime Then
                    iRetellRecordElapsed = 0
                    tmrAction.Enabled = False
                    m_bFormClosable = True

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()                                        ' Close dialog 
                Else
                    lblPlayerRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & (GetTimeLeftString(m_iRetellRecordTime - iRetellRecordElapsed))
                End If

            Case TEMActivity.TestState.IMPROMPTU_ON
                iImpromptuReadElapsed += 1

                ' Reading time is over; the timer stops until btnDocumentRecord_Click restarts it
                ' for the recording period.
                If iImpromptuReadElapsed > m_iImpromptuReadTime Then
                    iImpromptuReadElapsed = 0
                    tmrAction.Enabled = False

                    ' Close the file if it was used
                    If rbDocFile.Checked Then
                        ' Closes the document in the session only if it was launched as a file,
                        ' using the same share name the launch check used.
                        MySTM.CloseFile(APPMODEL.ActiveSession, m_DocumentInfo.FileShareNameWithPrefix, False, True)
                        WriteStatus(LOCAL.Text("TEM_STATUS_DOC_CLOSED", "Document closed"), False, False)
                    End If

                    btnDocumentRead.Enabled = False
                    lblDocumentReadStatus.Text = LOCAL.Text("TEM_STATUS_READING_DONE_REC", "Reading done. Start the recording now!")
                    btnDocumentRecord.Enabled = True
                    btnDocumentRecord.Focus()
                Else
                    lblDocumentReadStatus.Text = LOCAL.Text("TEM_STATUS_READING_LEFT", "Reading time left:") & "   " & GetTimeLeftString(m_iImpromptuReadTime - iImpromptuReadElapsed)
                End If


            ' Set by btnDocumentRecord_Click; the impromptu recording period is running and closes
            ' the dialog with OK when it ends.
            Case TEMActivity.TestState.IMPROMPTU_PAUSED
                iImpromptuRecordElapsed += 1

                If iImpromptuRecordElapsed > m_iImpromptuRecordTime Then
                    iImpromptuRecordElapsed = 0
                    tmrAction.Enabled = False
                    m_bFormClosable = True

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    lblDocumentRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & GetTimeLeftString(m_iImpromptuRecordTime - iImpromptuRecordElapsed)
                End If

            ' Same reading-period logic as impromptu, with the dialogue counter and duration.
            Case TEMActivity.TestState.DIALOG_ON
                iDialogReadElapsed += 1

                If iDialogReadElapsed > m_iDialogReadTime Then
                    iDialogReadElapsed = 0
                    tmrAction.Enabled = False

                    ' Close the file if it was used
                    If rbDocFile.Checked Then
                        MySTM.CloseFile(APPMODEL.ActiveSession, m_DocumentInfo.FileShareNameWithPrefix, False, True)
                        WriteStatus(LOCAL.Text("TEM_STATUS_DOC_CLOSED", "Document closed"), False, False)
                    End If

                    btnDocumentRead.Enabled = False
                    lblDocumentReadStatus.Text = LOCAL.Text("TEM_STATUS_READING_DONE_REC", "Reading done. Start the recording now!")
                    btnDocumentRecord.Enabled = True
                    btnDocumentRecord.Focus()
                Else
                    lblDocumentReadStatus.Text = LOCAL.Text("TEM_STATUS_READING_LEFT", "Reading time left:") & "   " & GetTimeLeftString(m_iDialogReadTime - iDialogReadElapsed)
                End If


            ' Dialogue recording period, entered from btnDocumentRecord_Click; it closes the
            ' dialog when the time is over.
            Case TEMActivity.TestState.DIALOG_PAUSED
                iDialogRecordElapsed += 1

                If iDialogRecordElapsed > m_iDialogRecordTime Then
                    iDialogRecordElapsed = 0
                    tmrAction.Enabled = False
                    m_bFormClosable = True

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    lblDocumentRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & GetTimeLeftString(m_iDialogRecordTime - iDialogRecordElapsed)
                End If

            ' Entered from btnCommentPrepare_CheckedChanged. When preparing ends, the form stays
            ' open and only enables RECORD.
            Case TEMActivity.TestState.PREPARING_ON
                iCommentPrepareElapsed += 1

                If iCommentPrepareElapsed > m_iCommentPrepareTime Then
                    iCommentPrepareElapsed = 0
                    tmrAction.Enabled = False
                    btnCommentRecord.Enabled = True
                    lblCommentPrepareStatus.Text = LOCAL.Text("TEM_STATUS_PREPEARING_DONE_REC", "Prepairing done. Start the recording now!")

                Else
                    lblCommentPrepareStatus.Text = LOCAL.Text("TEM_STATUS_PREPARING_LEFT", "Preparing...  Time left:") & "   " & GetTimeLeftString(m_iCommentPrepareTime - iCommentPrepareElapsed)
                End If

            ' Entered from btnCommentRecord_CheckedChanged; this is the comment recording period,
            ' which closes the dialog with OK.
            Case TEMActivity.TestState.PREPAIRING_PAUSED
                iCommentRecordElapsed += 1

                If iCommentRecordElapsed > m_iCommentRecordTime Then
                    iCommentRecordElapsed = 0
                    tmrAction.Enabled = False

                    m_bFormClosable = True
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    lblCommentRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & GetTimeLeftString(m_iCommentRecordTime - iCommentRecordElapsed)
                End If

            ' These states have no running period, so ticks in them do nothing.
            Case TEMActivity.TestState.RETELL_FILE_ON
            Case TEMActivity.TestState.RETELL_FINISHED
            Case TEMActivity.TestState.IMPROMPTU_FINISHED

        End Select

    End Sub

#End Region

#Region "DOCUMENT"
    ''' <summary>
    ''' Both options share this handler, so switching type calls it twice (one option unchecks, the
    ''' other checks). The result depends only on current control values, so both calls end in the
    ''' same state.
    ''' </summary>
    Private Sub rbDocType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDocFile.CheckedChanged, rbDocManual.CheckedChanged
        UpdateDocControls()
    End Sub

    ''' <summary>
    ''' The chosen path is kept in lblDocument.Text, which preview, launch and UpdateDocControls all
    ''' read back. A cancelled or rejected selection leaves the previous path in place.
    ''' </summary>
    Private Sub btnDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocument.Click
        Dim sSelectedFile As String = ""
        If SelectDocument("", sSelectedFile) Then
            lblDocument.Text = sSelectedFile
            UpdateDocControls()
        End If
    End Sub

    ''' <summary>
    ''' A missing file does nothing here and shows no message.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Dim fi As New System.IO.FileInfo(lblDocument.Text)

        If fi.Exists Then
            Me.OpenFile(fi)
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the button ends up checked. In file mode it launches the document to the
    ''' session and waits for users; in manual mode it starts the reading period at once.
    ''' </summary>
    Private Sub btnDocumentRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocumentRead.Click
        ' Launch document and start timing
        If (btnDocumentRead.Checked) Then
            m_bFormClosable = False
            btnTalk.Visible = False
            If rbDocFile.Checked Then
                ' Describes the launch for the session: open the file maximized once copied, as a
                ' non-player document, tagged as started from this assessment view.
                With m_DocumentInfo
                    .FileWinFullName = lblDocument.Text
                    .DocState = CMCCommon.CMCCommonDefs.RROBJ_DOCSTATE_NAME_OPENED
                    .WinState = CMCCommon.CMCCommonDefs.RROBJ_WNDSTATE_NAME_MAXIMIZED
                    .PlayerFile = False
                    .Args = ""
                    .LaunchFileWhenCopied = True
                    .InitiationView = FileLaunchInitiateView.TEM_Assessment
                End With

                ' A failed start shows a red message that stays on screen and returns without
                ' starting the launch poll.
                If Not MySTM.LaunchFileToSession(APPMODEL.ActiveSession, m_DocumentInfo, True) Then

                    WriteStatus(LOCAL.Text("TEM_STATUS_DOC_LAUNCH_ERR", "Document launch failed"), True, False)
                    Exit Sub
                Else
                    ' Do nothing, file launching is asynchronous and stm informes what happened.
                End If
                ' The launch completes asynchronously, so tmrDocumentLaunch polls until every user
                ' has the file before the reading period starts.
                tmrDocumentLaunch.Enabled = True       ' check that all are done and then start
            Else ' ManualDocument
                DocumentLaunched()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Starts the recording period after reading. The first check moves IMPROMPTU_ON to
    ''' IMPROMPTU_PAUSED, so the second check cannot also match; only one state change and one time
    ''' value apply.
    ''' </summary>
    Private Sub btnDocumentRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocumentRecord.Click
        If (btnDocumentRecord.Checked) Then
            Dim sTimeLeft As String = ""
            If m_CurrentState.Equals(TEMActivity.TestState.IMPROMPTU_ON) Then
                m_CurrentState = TEMActivity.TestState.IMPROMPTU_PAUSED
                sTimeLeft = GetTimeLeftString(m_TEMInfo.ImpromptuRecordTime)
            End If
            If m_CurrentState.Equals(TEMActivity.TestState.DIALOG_ON) Then
                m_CurrentState = TEMActivity.TestState.DIALOG_PAUSED
                sTimeLeft = GetTimeLeftString(m_TEMInfo.DialogRecordTime)
            End If

            lblDocumentReadStatus.Text = LOCAL.Text("TEM_STATUS_READING_DONE", "Reading done")
            lblDocumentRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & sTimeLeft

            btnDocumentRecord.Enabled = False
            ' tmrAction was stopped when reading ended; restarting it now counts recording in the
            ' matching ..._PAUSED branch.
            tmrAction.Enabled = True
            RaiseEvent PlayerCommandChanged(PlayerCommand.StartRecord)
        End If
    End Sub

    ''' <summary>
    ''' One-shot poll that re-arms itself while any accepted user has not yet launched the file, and
    ''' calls DocumentLaunched once all have. With no accepted users it calls DocumentLaunched on
    ''' the first tick.
    ''' </summary>
    Private Sub tmrDocumentLaunch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDocumentLaunch.Tick
        ' Check that all file are launch otherwise, check again 2 (2000 ms) seconds later
        tmrDocumentLaunch.Enabled = False       ' Only execute one time
        ' The new list is replaced at once by the controller's list of accepted users.
        Dim al As New SortedList(Of String, clsUser)
        al = APPMODEL.ActiveSession.Controller.GetAcceptedUsers
        For Each u As clsUser In al.Values
            If Not u.is_file_launched(m_DocumentInfo.FileShareNameWithPrefix) Then
                tmrDocumentLaunch.Enabled = True ' There's one, who can open file yet
                Exit Sub
            End If
        Next

        DocumentLaunched()

    End Sub

#End Region

#Region "COMMENT"

    ''' <summary>
    ''' Starts the preparing period. PREPARING_ON is the state tmrAction counts, and this is the
    ''' only place InternalStateChanged is raised.
    ''' </summary>
    Private Sub btnCommentPrepare_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCommentPrepare.CheckedChanged
        If (btnCommentPrepare.Checked) Then
            m_bFormClosable = False
            btnTalk.Visible = False
            Dim sTimeLeft As String = GetTimeLeftString(m_TEMInfo.CommentPrepareTime)
            lblCommentPrepareStatus.Text = LOCAL.Text("TEM_STATUS_PREPARING_LEFT", "Preparing...  Time left:") & "   " & sTimeLeft

            ' Disabling START makes preparing a single run; RECORD stays disabled until the tick
            ' handler ends the period.
            btnCommentPrepare.Enabled = False
            m_CurrentState = TEMActivity.TestState.PREPARING_ON
            RaiseEvent InternalStateChanged(m_CurrentState)
            tmrAction.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Starts the timed comment recording. PREPAIRING_PAUSED is the state tmrAction counts before
    ''' closing the dialog, and the button is disabled so it cannot start twice.
    ''' </summary>
    Private Sub btnCommentRecord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCommentRecord.CheckedChanged
        If (btnCommentRecord.Checked) Then
            Dim sTimeLeft As String = GetTimeLeftString(m_TEMInfo.CommentRecordTime)
            lblCommentRecordStatus.Text = LOCAL.Text("TEM_STATUS_RECORDING_LEFT", "Recording...  Time left:") & "   " & sTimeLeft

            btnCommentRecord.Enabled = False
            m_CurrentState = TEMActivity.TestState.PREPAIRING_PAUSED
            tmrAction.Enabled = True
            RaiseEvent PlayerCommandChanged(PlayerCommand.StartRecord)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' While a session call is open, the three activity panels are disabled so no test control can
    ''' change. Unchecking re-enables them and ends the call; FormClosing relies on this to close an
    ''' open call.
    ''' </summary>
    Private Sub btnTalk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTalk.CheckedChanged
        If btnTalk.Checked Then
            pnlComment.Enabled = False      ' These gropu boxes contains all other controls
            pnlDocument.Enabled = False
            pnlPlayer.Enabled = False
            MySTM.SessionCall(APPMODEL.ActiveSession, True)
        Else
            pnlComment.Enabled = True
            pnlDocument.Enabled = True
            pnlPlayer.Enabled = True
            MySTM.SessionCall(APPMODEL.ActiveSession, False)
        End If
    End Sub
End Class
