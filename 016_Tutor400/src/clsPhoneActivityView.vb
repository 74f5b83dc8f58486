' Adds a telephone-activity control set to the inherited activity view: start and end buttons plus
' a panel of check boxes for recording, free recording and automatic answering. The start button
' drives the session through Idle or Finished, Running and Paused, and SessionStateChanged reacts
' to each state by updating buttons and, on a fresh start, writing recording mode, player lock and
' auto-answer settings as STM properties. The bPaused field records whether the last state was
' Paused, so resuming skips that setup. Initialize must run before the other members because it
' places and configures the controls they use.
Imports GUICommon

Public Class clsPhoneActivityView
    Inherits clsActivityView

    ''' <summary>
    ''' Record and free-record are kept mutually exclusive by their CheckedChanged handlers, and the
    ''' chosen options are read only when the session enters Running.
    ''' </summary>
    Private WithEvents chkRecordDiscussion As New CheckBox
    Private WithEvents chkFreeRecord As New CheckBox
    Private WithEvents chkAutomaticAnswer As New CheckBox
    ''' <summary>
    ''' Holds the option check boxes, so EnableActivityControls can lock every option at once while
    ''' the activity is running or paused.
    ''' </summary>
    Private pnlOptionControls As New Panel
    ''' <summary>
    ''' True only while the session is Paused; every other state case and Initialize clear it.
    ''' </summary>
    Dim bPaused As Boolean
    Public Overrides Sub Initialize()
        MyBase.Initialize()
        With btnStartActivity
            Me.picActBG.Controls.Add(Me.btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.MouseClick
            ' Sits 30 pixels above the bottom of the background; the end button is then placed
            ' directly to its right, overlapping it by one pixel.
            .Location = New Point(21, picActBG.Height - .Height - 30)
            .Visible = True
        End With

        With btnEndActivity
            Me.picActBG.Controls.Add(Me.btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.MouseClick
            ' Starts disabled because nothing is running yet; SessionStateChanged enables it in
            ' Running and Paused.
            .ButtonState = CmdButton.CmdButton.ButtonStateType.Disabled
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            .Enabled = False
        End With


        ' h is the panel height, and the panel's bottom edge sits 40 pixels above the start
        ' button, e.g. a button top of 300 gives a panel from 180 to 260.
        Dim h As Integer = 80
        With pnlOptionControls
            Me.picActBG.Controls.Add(Me.pnlOptionControls)
            .Parent = picActBG
            .Location = New Point(cboxMediaSources.Left, btnStartActivity.Top - 40 - h)
            .BackColor = picMediaControlsBG.BackColor
            .Size = New Size(cboxMediaSources.Width, h)
            .BorderStyle = BorderStyle.Fixed3D
            .BringToFront()
        End With

        With chkRecordDiscussion
            Me.pnlOptionControls.Controls.Add(Me.chkRecordDiscussion)
            .Parent = pnlOptionControls
            .Location = New Point(5, 5)
            .AutoSize = True
            ' The recording option is usable only when the application model reports recording as
            ' enabled.
            .Enabled = APPMODEL.RecordingEnabled
        End With
        With chkFreeRecord
            Me.pnlOptionControls.Controls.Add(Me.chkRecordDiscussion)
            .Parent = pnlOptionControls
            ' Each box is stacked 5 pixels below the previous one; AutoSize makes Bottom follow
            ' the size of the box's text.
            .Location = New Point(chkRecordDiscussion.Left, chkRecordDiscussion.Bottom + 5)
            .AutoSize = True
            .Enabled = True
        End With
        
        With chkAutomaticAnswer
            Me.pnlOptionControls.Controls.Add(Me.chkRecordDiscussion)
            .Parent = pnlOptionControls
            .Location = New Point(chkRecordDiscussion.Left, chkFreeRecord.Bottom + 5)
            .AutoSize = True
            .Enabled = True
            ' Automatic answering is on by default.
            .Checked = True
        End With
        bPaused = False
        
    End Sub
    ''' <summary>
    ''' Sets the start button to Start whatever the current state; the next state change sets the
    ''' state-specific caption.
    ''' </summary>
    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()
        btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        chkRecordDiscussion.Text = LOCAL.Text("ACT_PHONE_RECORD", "Record phone conversations")
        chkFreeRecord.Text = LOCAL.Text("ACT_PHONE_FREERECORD", "Free recording")
        chkAutomaticAnswer.Text = LOCAL.Text("ACT_PHONE_AUTOANSWER", "Automatic call answering")

    End Sub
    Friend Overrides Sub SessionStateChanged(ByVal iState As GUICommon.Enums.SessionStates)
        MyBase.SessionStateChanged(iState)
        Select Case iState

            Case GUICommon.Enums.SessionStates.Idle
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                EnableActivityControls(True)

            Case GUICommon.Enums.SessionStates.Running
                ' When resuming from Paused, bPaused is True, so recording setup and player
                ' closing are skipped and only the buttons are updated.
                If Not bPaused Then
                    ' Defaults for a fresh start; only the branches below change them.
                    Session.Activity.CollectStudentTrack = True
                    Session.Activity.CollectMasterTrack = True
                    Session.Activity.FreeRecord = False
                    If is_connection Then
                        ' Record is tested first; since the handlers keep the two boxes exclusive,
                        ' at most one branch's box is checked.
                        If chkRecordDiscussion.Checked = True Then
                            Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity() Xor 32, True, False)
                            Session.SetSTMProperty("activity_record_mode", GUICommon.Enums.ActivityRecordModes.Record, True, False)
                        ElseIf chkFreeRecord.Checked = True Then
                            Session.Activity.FreeRecord = True
                            Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockFreeRecord(), True, False)
                            Session.SetSTMProperty("activity_record_mode", GUICommon.Enums.ActivityRecordModes.FreeRecord, True, False)
                        Else
                            Session.RemoveSTMProperty("activity_record_mode", False)
                            Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity() Xor 32, True, False) 'Make user able to pause
                            Session.Activity.CollectStudentTrack = False
                            Session.Activity.CollectMasterTrack = False
                        End If

                        Session.SetSTMProperty("TelephoneAutoAnswer", chkAutomaticAnswer.Checked, True, False)
                    End If
                    ' The player is closed unless the media source is a file.
                    If Not is_file_source Then MySTM.PlayerClose(Session)
                End If

                ' Pause is offered only with a connection and when PauseDenied is not set.
                btnStartActivity.Enabled = is_connection And Not PauseDenied
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection
                EnableActivityControls(False)
                bPaused = False

            Case GUICommon.Enums.SessionStates.Finished
                ' Clears the record mode, sets player_locked to 0 and restores track collection,
                ' so the next start begins from the same defaults.
                Session.RemoveSTMProperty("activity_record_mode", False)
                Session.SetSTMProperty("player_locked", 0, True, False)

                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                EnableActivityControls(True)
                Session.Activity.CollectStudentTrack = True
                Session.Activity.CollectMasterTrack = True

                bPaused = False

            Case GUICommon.Enums.SessionStates.Paused

                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection
                EnableActivityControls(False)
                bPaused = True

        End Select
    End Sub
    Private Sub EnableActivityControls(ByVal bEnable As Boolean)
        pnlOptionControls.Enabled = bEnable
    End Sub
    '==============================================================================================================
    'Validate conditions
    '==============================================================================================================

    Private Sub chkRecordDiscussion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRecordDiscussion.CheckedChanged
        ' Checking one recording mode unchecks the other; unchecking changes nothing, so both may
        ' be off.
        If chkRecordDiscussion.Checked = True Then
            chkFreeRecord.Checked = False
        End If
    End Sub
    Private Sub chkFreeRecording_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFreeRecord.CheckedChanged
        If chkFreeRecord.Checked = True Then
            chkRecordDiscussion.Checked = False
        End If
    End Sub


    '==============================================================================================================
    'Respond to command buttons
    '==============================================================================================================
    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As Object) Handles btnStartActivity.ButtonMouseClick
        ' Cycles the session: Idle or Finished go to Running after three checks, Running goes to
        ' Paused, and Paused goes back to Running.
        Select Case Session.State
            Case Enums.SessionStates.Idle, Enums.SessionStates.Finished

                'Exit if there are no students in session
                If Not IsStudentsInSession() Then Exit Sub
                'Exit if media source is unused or not selected
                If Not IsAudioSourceReady() Then Exit Sub
                'User may not start while ordinary chat is ongoing
                If Not IsNormalChatOngoing() Then Exit Sub

                ' Setting the state leads to SessionStateChanged, which applies the options read
                ' from the check boxes.
                Session.State = Enums.SessionStates.Running
            Case Enums.SessionStates.Running
                Session.State = Enums.SessionStates.Paused
            Case Enums.SessionStates.Paused
                ' Active calls are ended before the session resumes.
                Me.EndActiveCalls()
                Session.State = Enums.SessionStates.Running

        End Select
    End Sub
    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As Object) Handles btnEndActivity.ButtonMouseClick
        ' Can be pressed whenever the button is enabled, which SessionStateChanged allows in
        ' Running and Paused with a connection.
        Session.State = Enums.SessionStates.Finished
    End Sub

    ''' <summary>
    ''' Returns True when the activity may start and False only when the user cancels the dialog.
    ''' When a chat view exists, session chat is disabled through it even if chat_enabled is off;
    ''' otherwise enabled chat is switched off through two STM properties.
    ''' </summary>
    Private Function IsNormalChatOngoing() As Boolean

        ' CBool converts the property value, and the result decides whether the user is asked
        ' first.
        Dim bChatEnabled As Boolean = CBool(Session.GetSTMProperty("chat_enabled"))
        If (Not APPMODEL.Controller.ChatView Is Nothing) Then

            If bChatEnabled Then
                Dim dlgResult As DialogResult = MessageBox.Show(LOCAL.Text("ACT_PHONE_DLG_ENDSESCHAT",
                "Session chat should be ended before starting the Telephone activity. Would you like to end it now?"),
               BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning,
               MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

                If dlgResult = DialogResult.Cancel Then
                    Return False
                End If
            End If
            ' Reached after OK or when chat was not enabled, so the view's session chat is
            ' disabled in both cases.
            APPMODEL.Controller.ChatView.DisableSessionChat(Session)
        ElseIf bChatEnabled Then
            Session.SetSTMProperty("chat_enabled", False, True, False)
            Session.SetSTMProperty("UserInterface/Chat", False, True, False)
        End If
        Return True
    End Function


End Class
