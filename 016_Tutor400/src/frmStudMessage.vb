Option Explicit On
Option Strict On
Imports System.Diagnostics

''' -----------------------------------------------------------------------------
''' <summary>
''' ClassObject for Sending Messages
''' </summary>
''' -----------------------------------------------------------------------------
Public Class frmStudMessage

    Private Enum ReceiverType
        All
        Session
        Student
    End Enum
    Private m_ReceiverType As ReceiverType

    Private m_oModel As clsAppModel
    ''' <summary>
    ''' Keys are combo indexes written as strings ("0" for All, then "1", "2", …). Each value is the
    ''' item sent to when that combo entry is selected, so the combo and this list must always be
    ''' filled together.
    ''' </summary>
    Private Receivers As New System.Collections.SortedList

    Private currentFont As Font

#Region "WinForms code"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.currentFont = Me.txtMessage.SelectionFont

    End Sub

#End Region

#Region "Form Events"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Form has been loaded
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event Args</param>
    ''' <remarks>
    '''  Layout all form elements
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub frmMessageSend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR

        '** start with top left corner...
        txtMessage.Location = New Point(10, 20)

        '*************** groupbox send ******************
        '** Position send button
        '** place the control in the container both control and form will share the same controls 
        '** entirely... Any modifications to the imagelist selected will be visible across..
        With btnSend
            ' The buttons are added at run time. Every later position is derived from btnSend, so
            ' btnSend must be placed first.
            Me.gbSend.Controls.Add(btnSend)
            .Parent = gbSend
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(txtMessage.Left + 5, txtMessage.Top + txtMessage.Height + 10)
        End With

        '** Position char  map button
        '** place the control in the container both control and form will share the same controls 
        '** entirely... Any modifications to the imagelist selected will be visible across..
        With btnCharMap
            Me.gbSend.Controls.Add(btnCharMap)
            .Parent = gbSend
            .ButtonTextAlign = ContentAlignment.MiddleCenter
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonText = "+"
            .Top = btnSend.Top
            .Left = btnSend.Left + btnSend.Width
            .Enabled = True
        End With

        '** position target label next to send button (to the right) hight should be adjusted 
        lblTarget.Location = New Point(btnSend.Left + btnSend.Width + 5, btnSend.Top + 4)

        '** position target combo next to the text box (to the right) use the bottom line of the send button
        cboReceiver.Location = New Point(txtMessage.Left + txtMessage.Width - cboReceiver.Width, btnSend.Top)

        '** position close checkbox below send button left aligned
        chkClose.Location = New Point(btnSend.Left, btnSend.Top + btnSend.Height + 10)

        '** position number box to the right of the textfield (hight adjust to close box)
        nupdTime.Location = New Point(txtMessage.Left + txtMessage.Width - nupdTime.Width, chkClose.Top)
        nupdTime.Height = chkClose.Height

        '** adjust width of checkbox - currently too wide...
        chkClose.Width = txtMessage.Width - nupdTime.Width - 5

        '** position close window checkbox on the next line left align
        chkCloseWin.Location = New Point(chkClose.Left, chkClose.Top + chkClose.Height)
        ' This leaves the same margin on both sides of the group box.
        chkCloseWin.Width = gbSend.Width - (chkCloseWin.Left * 2)
        '** now size the groupox:
        gbSend.Height = chkCloseWin.Top + chkCloseWin.Height + 10

        '** now layout gbMessage (lower groupbox)
        lnkClosePrev.Location = New Point(chkClose.Left, 20)
        lnkClearPrev.Location = New Point(lnkClosePrev.Left, lnkClosePrev.Top + lnkClosePrev.Height)
        ' gbPrev is placed only after gbSend.Height is final.
        gbPrev.Location = New Point(gbSend.Left, gbSend.Top + gbSend.Height + 5)
        gbPrev.Size = New Size(gbSend.Width, lnkClearPrev.Top + lnkClearPrev.Height + 5)

        With btnClose
            Me.Controls.Add(btnClose)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20

            ' The button is right-aligned under gbPrev, so gbPrev must be sized first.
            .Location = New Point(gbPrev.Left + gbPrev.Width - .Width, gbPrev.Top + gbPrev.Height + 10)
        End With

        lblStatus.Location = New Point(gbPrev.Left + 5, btnClose.Top + 3)
        lblStatus.Text = ""

        '** now size the window:
        Me.Size = New Size((gbPrev.Left * 3) + gbPrev.Width, btnClose.Top + btnClose.Height + 40)

        '** Get all text fields set:
        CultureChanged()

    End Sub

    Friend Sub CultureChanged()

        gbSend.Text = modMain.LOCAL.Text("MSGS_WRITEANDSEND", "Write and send a message")
        Me.Text = modMain.LOCAL.Text("MSGS_TITLE", "Messages")
        btnSend.ButtonText = modMain.LOCAL.Text("MSGS_SEND", "Send")
        ' The "+" glyph is the same in every language and is not localized.
        btnCharMap.ButtonText = "+"
        btnCharMap.ButtonToolTip = modMain.LOCAL.Text("MSGS_CHARMAP", "Show Character Map")
        btnSend.ButtonToolTip = modMain.LOCAL.Text("MSGS_TTIP_SEND", "Send message to students")
        btnClose.ButtonText = modMain.LOCAL.Text("MSGS_BTN_CLOSE", "Close")
        btnClose.ButtonToolTip = modMain.LOCAL.Text("MSGS_TTIP_CLOSE", "Close this window")

        chkClose.Text = modMain.LOCAL.Text("MSGS_CHK_CLOSEAFTER", "Close sent message from students after/s:")

        lnkClosePrev.Text = modMain.LOCAL.Text("MSGS_LNK_CLOSEPREV", "Close previous messages from students now")
        lnkClearPrev.Text = modMain.LOCAL.Text("MSGS_LNK_CLEARPREV", "Clear previous message contents from students now")
        gbPrev.Text = modMain.LOCAL.Text("MSGS_PREV_MSG", "Previous messages")

        lblTarget.Text = modMain.LOCAL.Text("MSGS_TARGET", "Target:")
        ' This must follow the text assignment, because the label's AutoSize width changes with
        ' the localized text and the label is right-aligned against the combo.
        lblTarget.Left = cboReceiver.Left - lblTarget.Width - 5
        chkCloseWin.Text = modMain.LOCAL.Text("MSGS_CHK_CLOSEWIN", "Close this window after sending message to the students")

        Dim iLastSelected As Integer = cboReceiver.SelectedIndex


        ' Nothing is selected before the first FillCombo, so the combo is left alone then. After
        ' that it is refilled to pick up the new "All"/"Session" texts, and the same position is
        ' selected again.
        If iLastSelected <> -1 Then
            FillCombo()
            cboReceiver.SelectedIndex = iLastSelected
        End If

    End Sub

    Public Sub UpdateReceiver()

        ' Model.MessageReceiver must be set before this runs, since GetType is called on it. The
        ' receiver type is found by comparing runtime types with the workstation and the active
        ' session.
        If Me.Model.MessageReceiver.GetType Is modMain.MYWORKSTATION.GetType Then
            m_ReceiverType = ReceiverType.Student
        ElseIf Me.Model.MessageReceiver.GetType Is modMain.APPMODEL.ActiveSession.GetType Then
            m_ReceiverType = ReceiverType.Session
        Else
            m_ReceiverType = ReceiverType.All
        End If

        FillCombo()

    End Sub

    Private Sub FillCombo()

        Dim oSession As clsSession
        Dim oUser As clsUser

        Dim iReceiver As Integer = -1

        ' This stays "-1" when the receiver is neither a user nor a session. Session IDs are
        ' compared as given and user IDs as strings.
        Dim sMyID As String = "-1"

        cboReceiver.Items.Clear()
        cboReceiver.Items.Add(modMain.LOCAL.Text("MSGS_CBO_ALL", "All"))

        Receivers.Clear()
        Receivers.Add(0.ToString, modMain.MySTM.Classroom)

        If Me.Model.MessageReceiver.GetType Is modMain.MYWORKSTATION.GetType Then
            oUser = CType(Me.Model.MessageReceiver, clsUser)
            sMyID = oUser.ID.ToString
        End If

        If Me.Model.MessageReceiver.GetType Is modMain.APPMODEL.ActiveSession.GetType Then
            oSession = CType(Me.Model.MessageReceiver, clsSession)
            sMyID = oSession.ID
        End If

        '** now fill the combo and the hashtable:
        Dim iCnt As Integer = 0

        For Each oSession In modMain.APPMODEL.Sessions.Values

            iCnt += 1
            cboReceiver.Items.Add(modMain.LOCAL.Text("MSGS_CBO_SES", "Session") & " " & oSession.Label)
            ' iCnt rises once per added combo entry, so key iCnt.ToString always equals that
            ' entry's combo index. SendMessage depends on this to map SelectedIndex to a receiver.
            Receivers.Add(iCnt.ToString, oSession.STMSession)

            If m_ReceiverType = ReceiverType.Session _
                AndAlso sMyID = oSession.ID Then
                ' Items.Count - 1 is the index of the entry just added, e.g. "All" plus two
                ' sessions gives index 2 for the second session.
                iReceiver = cboReceiver.Items.Count - 1
            End If
        Next

        For Each oUser In modMain.APPMODEL.UsersList.Values
            ' Users who are not Accepted get neither a combo entry nor a key, and iCnt is not
            ' raised, so the indexes stay aligned.
            If oUser.Accepted Then
                iCnt += 1
                cboReceiver.Items.Add(oUser.Name)
                Receivers.Add(iCnt.ToString, oUser.STMUser)
                If m_ReceiverType = ReceiverType.Student Then
                    If sMyID = oUser.ID.ToString Then
                        iReceiver = cboReceiver.Items.Count - 1
                    End If
                End If
            End If
        Next

        ' No match for the current receiver falls back to index 0, "All".
        If iReceiver = -1 Then
            cboReceiver.SelectedIndex = 0
        Else
            cboReceiver.SelectedIndex = iReceiver
        End If

        txtMessage.Focus()

    End Sub

    Private Function SendMessage(ByVal sMessageText As String) As Boolean


        ' Always sends untimed (TutorShowOnce); the result of the inner call is not passed on.
        SendMessage(sMessageText, False)

    End Function

    ''' <summary>
    '''  If MessageText is Nothing,
    '''   then we tell the students to close the MessageForm
    '''   else we show a messageform with the given text
    ''' </summary>
    ''' <param name="sMessageText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SendMessage(ByVal sMessageText As String, ByVal bShowTimed As Boolean) As Boolean

        Dim oT As New Object()
        Dim oPropbag As New STM.Objects.PropertyBag
        Dim oMessage As New STM.Objects.PropertyBag
        Dim sTime As String = ""

        ' Two bags are used: oPropbag holds the command and show time, and oMessage holds the text
        ' and ID. Both are set on the same target.
        oPropbag.Inherit = True
        oPropbag.SessionsInherit = False

        oMessage.Inherit = True
        oMessage.SessionsInherit = False

        '** ensure that the comment back to this installation will be routed properly
        oMessage.SetProperty("Message/Tutor/ID", Now.Ticks)

        ' Nothing closes earlier messages through RemoveState. An empty string is not Nothing, so
        ' it is shown like a normal untimed message with empty text.
        If sMessageText Is Nothing Then
            oPropbag.SetProperty("Message", Nothing)
        Else
            oMessage.SetProperty("Message/Tutor/Text", sMessageText)
            If bShowTimed Then
                ' Seconds to milliseconds: the default 10 gives 10000. The range 1–1000 gives at
                ' most 1000000, which fits an Int32.
                oPropbag.SetProperty("Message/Tutor/ShowTime", Convert.ToInt32(nupdTime.Value) * 1000)
                sTime = "  ShowTime: " & CType(Convert.ToInt32(nupdTime.Value) * 1000, String) & "ms"
                oPropbag.SetProperty("Message/Tutor/Command", MessageCommands.TutorShow)
            Else
                oPropbag.SetProperty("Message/Tutor/Command", MessageCommands.TutorShowOnce)
            End If
        End If

        ' A key is missing when nothing is selected (SelectedIndex -1). Then nothing is sent, yet
        ' True is still returned.
        If Receivers.ContainsKey(cboReceiver.SelectedIndex.ToString) Then


            oT = Receivers.Item(cboReceiver.SelectedIndex.ToString)

            If sMessageText Is Nothing Then

                modMain.APPLOG.WriteLine("<- Message    CLOSE          Target: " & cboReceiver.Text)
                modMain.MySTM.Statemanager.CommonOperations.RemoveState(modMain.MySTM.Classroom, DirectCast(oT, STM.Objects.IItem), oPropbag)
            Else
                modMain.APPLOG.WriteLine("<- Message    SHOW           Target: " + cboReceiver.Text + "  Message: " + (CType(oMessage.GetProperty("Message/Tutor/Text"), String)) + sTime)
                modMain.MySTM.Statemanager.CommonOperations.SetState(modMain.MySTM.Classroom, DirectCast(oT, STM.Objects.IItem), oPropbag)
                ' The text bag is removed and then set again on the target. It is set after the
                ' command bag.
                modMain.MySTM.Statemanager.CommonOperations.RemoveState(modMain.MySTM.Classroom, DirectCast(oT, STM.Objects.IItem), oMessage)
                modMain.MySTM.Statemanager.CommonOperations.SetState(modMain.MySTM.Classroom, DirectCast(oT, STM.Objects.IItem), oMessage)
            End If

        End If

        Return True
    End Function

#End Region

    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean)
        WriteStatus(sText, bHilight, True)
    End Sub

    ''' <summary>
    ''' If a message is Shown (on top of screen) then SHOW the time
    ''' so automatic clear is to be reconsidered!
    ''' </summary>
    ''' <param name="sText"></param>
    ''' <param name="bHilight"></param>
    ''' <param name="bClearAutomaticly"></param>
    ''' <remarks></remarks>
    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)

        ' Status writes are dropped during shutdown.
        If modMain.APPMODEL.ApplicationShuttingDown = True Then Return

        ' Stopping the timer first means a tick left over from an earlier status cannot blank the
        ' new text early. Re-enabling it gives the new text the full 3000 ms interval.
        tmrStatus.Enabled = False
        lblStatus.Text = sText
        If bHilight Then
            lblStatus.ForeColor = Color.Red
        Else
            lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If
        ' Empty text never starts the timer.
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly Then tmrStatus.Enabled = True
        End If
        ' The label is repainted at once rather than on the next paint cycle.
        lblStatus.Refresh()

    End Sub

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        lblStatus.Text = ""
    End Sub

    Public Property Model() As clsAppModel
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsAppModel)
            m_oModel = Value
        End Set
    End Property

    Private Sub btnSend_ButtonMouseClick(ByVal sender As Object) Handles btnSend.ButtonMouseClick
        If txtMessage.Text.Length = 0 Then
            WriteStatus(modMain.LOCAL.Text("MSGS_STATUS_NOTEXT", "No text to send"), True)
        Else
            SendMessage(txtMessage.Text, chkClose.Checked)
            WriteStatus(modMain.LOCAL.Text("MSGS_SENDING_DONE", "Message sending done"), False)

            ' When this box is checked, the receiver is cleared and the typed text is kept.
            ' Otherwise the text box is emptied for the next message.
            If chkCloseWin.Checked Then
                modMain.APPMODEL.MessageReceiver = Nothing
            Else
                txtMessage.Text = ""
                txtMessage.Focus()
            End If
        End If
    End Sub

    Private Sub btnCharMap_ButtonMouseClick(ByVal sender As Object) Handles btnCharMap.ButtonMouseClick

        ' Start the character map application.
        Dim oProcess As New ProcessStartInfo()

        oProcess.UseShellExecute = True
        oProcess.WorkingDirectory = System.Environment.CurrentDirectory
        ' charmap.exe is started from the Windows system directory.
        oProcess.FileName = System.Environment.SystemDirectory & "\charmap.exe"

        Process.Start(oProcess)

    End Sub

    Private Sub txtMessage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMessage.KeyDown
        ' Shift+Enter adds a carriage return within the same Message.
        If e.KeyCode = Keys.Enter AndAlso (e.Modifiers And Keys.Shift) <> Keys.Shift Then
            ' Enter without Shift sends, and Shift+Enter adds a new line.
            e.SuppressKeyPress = True
            btnSend_ButtonMouseClick(btnSend)
        End If
    End Sub

    Private Sub btnClose_ButtonMouseClick(ByVal sender As Object) Handles btnClose.ButtonMouseClick
        modMain.APPMODEL.MessageReceiver = Nothing
    End Sub

    Private Sub lnkClosePrev_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClosePrev.LinkClicked
        SendMessage(Nothing)
        WriteStatus(modMain.LOCAL.Text("MSGS_STATUS_OLD_CLOSED", "Old messages closed from students"), False)
    End Sub

    Private Sub lnkClearPrev_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClearPrev.LinkClicked
        SendMessage("")
        WriteStatus(modMain.LOCAL.Text("MSGS_STATUS_CLEARED", "Old messages cleared from students"), False)
    End Sub

    Private Sub chkClose_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClose.CheckedChanged
        nupdTime.Enabled = chkClose.Checked
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click

        ' Get the Text format from the DataFormats.
        Dim formatToPaste As DataFormats.Format
        formatToPaste = DataFormats.GetFormat(DataFormats.Text)

        ' Only the plain Text format is pasted, which drops any formatting from the source. The
        ' font captured in the constructor is then applied to the whole box in regular style, so
        ' earlier text loses its styling too.
        txtMessage.Paste(formatToPaste)
        Me.txtMessage.SelectAll()
        Me.txtMessage.SelectionFont = New Font(Me.currentFont.Name, Me.currentFont.Size)
        Me.txtMessage.DeselectAll()
        Me.txtMessage.ScrollToCaret()

    End Sub

    ''' <summary>
    ''' In case of reply, add the reply text as input to the message box.
    ''' </summary>
    ''' <param name="replytext">Reply text</param>
    Public Sub SetMessageText(ByVal replytext As String)

        Me.txtMessage.Text = replytext
        Me.txtMessage.ScrollToCaret()
        ' The caret is moved to the end so typing continues after the reply text.
        Me.txtMessage.Select(Me.txtMessage.TextLength, 0)

    End Sub

End Class
