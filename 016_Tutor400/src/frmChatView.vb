''' <summary>
''' Shows the chat of six classroom sessions in a tutor window and lets the tutor send, clear, save
''' and print it, and switch student chatting on or off for one session or the whole classroom. The
''' Load handler builds one tab button, one read-only RichTextBox and one label per session, all
''' keyed by the session index string in three SortedLists, plus an "All" tab; it then applies
''' activity-based disabling, restores stored history and sets localized texts. TabClicked,
''' UpdateTabButtons and UpdateTextboxes switch between a 3x2 grid of all boxes and one box filling
''' the output panel, and the handlers check whether btnAll is Selected to choose between acting on
''' every session and acting on m_sSelectedID. Outgoing messages go through MySTM.SendChat and are
''' echoed locally through ChatMessageReceived, which also shows incoming messages. Closing passes
''' through ShowCloseWindow, which may show a dialog that stores or removes the history in STM
''' before the form closes itself.
''' </summary>
Public Class frmChatView

    ''' <summary>
    ''' Margin in pixels for the layout: the first tab sits at (xoffset, yoffset), and panel widths
    ''' and heights subtract multiples of these two values.
    ''' </summary>
    Private xoffset As Integer = 10
    Private yoffset As Integer = 10
    ''' <summary>
    ''' Becomes True once the tutor toggles chat with btnEnableChat, so that closing then shows the
    ''' close-options dialog; DisableSessionChat sets it back to False.
    ''' </summary>
    Private m_bAskConfirmations As Boolean
    ''' <summary>
    ''' Set just before the form closes itself after the close dialog, so ShowCloseWindow lets that
    ''' close through; WriteStatus also stops writing once it is set.
    ''' </summary>
    Private m_bClosing As Boolean

    Private m_oModel As clsAppModel
    ''' <summary>
    ''' Tag of the selected tab: "0" to "5" for a session, or "7" for btnAll. It stays Nothing until
    ''' the first tab is selected.
    ''' </summary>
    Private m_sSelectedID As String
    ''' <summary>
    ''' The box whose text pdoc_BeginPrint splits into lines; PrintContents points it at a session
    ''' box before each print job.
    ''' </summary>
    Private m_tPrintSource As New RichTextBox()
    Private m_sPrintingText As String

    Private COLOR_DISABLED_BG As Color = Color.LightGray

    ''' <summary>
    ''' Scratch variable that the Load loop and DisableSesChatControlsByActivityType point at one
    ''' session tab after another.
    ''' </summary>
    Dim btnSes As New CmdButton.CmdButton

    ''' <summary>
    ''' The "All" tab. Its Selected state is the switch that every handler reads to decide between
    ''' acting on all sessions and acting on m_sSelectedID.
    ''' </summary>
    Private WithEvents btnAll As New CmdButton.CmdButton
    ''' <summary>
    ''' Reassigned to each new session box during Load; the six boxes get their handlers through
    ''' AddHandler.
    ''' </summary>
    Private WithEvents txtSes As New System.Windows.Forms.RichTextBox
    Private WithEvents btnSave As New CmdButton.CmdButton
    Private WithEvents btnCharMap As New CmdButton.CmdButton
    Private WithEvents btnPrint As New CmdButton.CmdButton
    Private WithEvents btnClear As New CmdButton.CmdButton
    Private WithEvents btnSend As New CmdButton.CmdButton
    Private WithEvents btnEnableChat As New CmdButton.CmdButton
    Private WithEvents btnClose As New CmdButton.CmdButton
    Private lblSesLabel As Label

    ''' <summary>
    ''' Created on the first print and kept, so that pdoc_BeginPrint can read the print range the
    ''' user chose.
    ''' </summary>
    Private m_PrinterDialog As System.Windows.Forms.PrintDialog

    ''' <summary>
    ''' The lines of the current print job and how many of them have been drawn; both carry the
    ''' position from one PrintPage call to the next.
    ''' </summary>
    Private m_LinesToPrint() As String
    Private m_iLinesPrinted As Integer

    ''' <summary>
    ''' Tab buttons, session boxes and session labels, each keyed by the session index string, so
    ''' one key finds all three controls of a session. m_colButtons also holds btnAll under key "7".
    ''' </summary>
    Private m_colButtons As New SortedList
    Private m_colTextboxes As New SortedList
    Private m_colSesLabels As New SortedList

    Private WithEvents pdoc As System.Drawing.Printing.PrintDocument

    Dim fCloseDlg As frmChatCloseDialog
    Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor()
    ''' <summary>
    ''' The input box's selection font as set up by InitializeComponent; it is applied again after a
    ''' paste so pasted text looks like typed text.
    ''' </summary>
    Private currentFont As Font

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' Read after InitializeComponent, so the font comes from the designer settings of
        ' txtInput.
        currentFont = Me.txtInput.SelectionFont
    End Sub

    Private Sub frmChatView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR

        Dim iXend As Integer
        Dim i As Integer

        ' Builds the six session tabs from left to right. Each tab is its label's measured width
        ' plus 20 wide, and iXend keeps the right edge of the last tab so the next one starts
        ' there; a first label 60 wide gives a tab at x 10 ending at 90 when Width follows
        ' ButtonWidth.
        For i = 0 To 5

            Dim oSes As clsSession = APPMODEL.Sessions(i.ToString)

            btnSes = New CmdButton.CmdButton

            With btnSes
                Me.Controls.Add(btnSes)
                .Parent = Me
                .Name = "btnSes_" & i.ToString
                .ButtonText = oSes.Label
                .ButtonImageList = BRAND.ilstTabButton
                .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Rectangle
                .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggleButton
                .ButtonAutoWidth = False
                .ButtonWidth = GetTextLength(.ButtonText) + 20

                If i = 0 Then ' First button of row 
                    .Location = New System.Drawing.Point(xoffset, yoffset)
                Else ' Buttons that sit at the right of another
                    .Location = New System.Drawing.Point(iXend, yoffset)
                End If

                iXend = .Left + .Width
                ' The Tag holds the session index, which TabClicked and UpdateTabButtons read back
                ' to find the session, its box and its label.
                .Tag = i.ToString
                ' A tab button for a round-table session is disabled at creation;
                ' DisableSesChatControlsByActivityType later disables telephone sessions as well.
                .Enabled = Not oSes.Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE)
            End With
            ' Session tabs are created at run time, so their click goes to TabClicked through
            ' AddHandler rather than a Handles clause.
            AddHandler btnSes.ButtonMouseClick, AddressOf TabClicked
            m_colButtons.Add(i.ToString, btnSes)
        Next i

        ' The loop leaves i at 6, so btnAll gets Tag and key "7" and shares no key with a session.
        i = i + 1

        With btnAll
            Me.Controls.Add(btnAll)
            .Parent = Me
            .Name = "btnAll"
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Rectangle
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggleButton
            .ButtonAutoWidth = False
            ' btnAll sits right of the last session tab; CultureChanged sets its width once the
            ' localized text is known.
            .Location = New System.Drawing.Point(iXend, yoffset)
            .Tag = i.ToString
        End With

        m_colButtons.Add(i.ToString, btnAll)


        'create textboxes
        For i = 0 To 5

            Dim oSes As clsSession = APPMODEL.Sessions(i.ToString)
            txtSes = New System.Windows.Forms.RichTextBox
            With txtSes
                pnlOutBG.Controls.Add(txtSes)
                .Parent = pnlOutBG
                .Visible = True
                .Height = pnlOutBG.Height / 2
                .Width = pnlOutBG.Width / 3

                If (i >= 0) And (i < 3) Then
                    .Left = .Width * i
                    .Top = 0
                Else
                    .Left = .Width * (i - 3)
                    .Top = .Height
                End If


                .BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                .ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
                .Multiline = True
                .ReadOnly = True
                .HideSelection = False
                .Tag = i.ToString
            End With
            ' MouseDown selects the session's tab through txtSes_Click, and a clicked link goes to
            ' txtSes_LinkClicked.
            AddHandler txtSes.MouseDown, AddressOf txtSes_Click
            AddHandler txtSes.LinkClicked, AddressOf txtSes_LinkClicked
            m_colTextboxes.Add(i.ToString, txtSes)

            oSes = APPMODEL.Sessions(i.ToString)
            Me.lblSesLabel = New Label

            ' The label is placed in a box corner by UpdateTextboxes. Right anchoring keeps it
            ' near the right edge when the panel resizes.
            With lblSesLabel
                pnlOutBG.Controls.Add(Me.lblSesLabel)
                .Parent = pnlOutBG
                .AutoSize = True
                .Text = oSes.Label
                .Font = New Font("Arial", 10, FontStyle.Bold)
                .Anchor = .Anchor Or AnchorStyles.Right
                .BringToFront()
            End With

            oSes.Controller.GetAcceptedUsersCount()

            txtSes.Refresh()
            ' Stored under the same key as the box, so UpdateTextboxes can find a box's label from
            ' the box's Tag.
            m_colSesLabels.Add(i.ToString, lblSesLabel)
        Next i

        ' Clear, Print and Save form one button group of equal 30-pixel width with rounded outer
        ' corners; pnlOutBG_Resize places them right-aligned above the output panel.
        With btnClear
            Me.Controls.Add(btnClear)
            .Parent = Me
            .ButtonText = ""
            .ButtonImageList = BRAND.ilstTwinBtnLeft_A
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.LeftTopBottom
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 9
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonAutoWidth = False
            .ButtonWidth = 30
        End With

        With btnPrint
            Me.Controls.Add(btnPrint)
            .Parent = Me
            .ButtonText = ""
            .ButtonImageList = BRAND.ilstTwinBtnLeft_A
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Rectangle
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 10
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonAutoWidth = False
            .ButtonWidth = btnClear.ButtonWidth

        End With

        With btnSave
            Me.Controls.Add(btnSave)
            .Parent = Me
            .ButtonText = ""
            .ButtonImageList = BRAND.ilstTwinBtnLeft_A
            .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.RightTopBottom
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 11
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonAutoWidth = False
            .ButtonWidth = btnClear.ButtonWidth
        End With

        ' The output panel starts right under the tab row and leaves a right margin of two and a
        ' half offsets.
        With pnlOutBG
            .Top = btnAll.Top + btnAll.Height
            .Left = xoffset
            .Width = Me.Width - (2.5 * xoffset)
        End With


        Me.lblEnableChat.Location = New System.Drawing.Point(xoffset, yoffset)

        With btnEnableChat
            pnlInputBG.Controls.Add(btnEnableChat)
            .Parent = pnlInputBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.ToggleButton
            ' Stacks the Enable toggle under its caption with half an offset of space; lblSendChat
            ' and txtInput below follow the same pattern.
            .Location = New System.Drawing.Point(xoffset, Me.lblEnableChat.Top + Me.lblEnableChat.Height + yoffset / 2)

        End With

        lblSendChat.Location = New System.Drawing.Point(xoffset, btnEnableChat.Top + btnEnableChat.Height + (2 * yoffset))
        txtInput.Text = ""
        txtInput.Location = New System.Drawing.Point(xoffset, lblSendChat.Top + lblSendChat.Height + yoffset / 2)

        With btnSend
            pnlInputBG.Controls.Add(btnSend)
            .Parent = pnlInputBG
            .ButtonImageList = BRAND.ilstButton75_20
            ' btnSend is placed from the input box's designer width first; the input box is then
            ' narrowed to end 10 pixels before it. Swapping these two steps would move the button.
            .Location = New System.Drawing.Point(txtInput.Left + txtInput.Width + xoffset, txtInput.Top)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        End With

        txtInput.Width = btnSend.Left - txtInput.Left - 10
        txtInput.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        With btnCharMap
            pnlInputBG.Controls.Add(btnCharMap)
            .Parent = pnlInputBG
            .ButtonImageList = BRAND.ilstButton75_20
            ' The character-map button sits right after btnSend, and both keep their place through
            ' right anchoring.
            .Location = New System.Drawing.Point(btnSend.Right, txtInput.Top)
            .ButtonText = "+"
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right

        End With

        'btnClose
        With btnClose
            pnlBottom.Controls.Add(btnClose)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            ' Right-aligned 10 pixels from the bottom panel's right edge.
            .Location = New System.Drawing.Point(btnClose.Parent.Width - btnClose.Width - 10, 10)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            .BringToFront()
        End With

        'put the input bg panel in place
        With pnlInputBG
            ' Docked to the bottom at a fixed 170-pixel height; the output panel gets the height
            ' that remains.
            .Height = 170
            .BackColor = Color.Transparent
            .Dock = DockStyle.Bottom
            .Left = pnlOutBG.Left
        End With

        pnlBottom.BackColor = CAPTION_BG_COLOR

        pnlBottom.Height = 40
        ' With a form 600 high, the input panel 170 high and the output panel at top 40, the
        ' height is 600 - 170 - 40 - 40 = 350.
        pnlOutBG.Height = Me.Height - pnlInputBG.Height - pnlOutBG.Top - (4 * yoffset)

        With lblStatus
            .Parent = pnlBottom
            .Text = ""

            .Location = New System.Drawing.Point(txtInput.Left, 15)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            .BackColor = Color.Transparent
            .BringToFront()
        End With

        DisableSesChatControlsByActivityType()
        ' Runs after DisableSesChatControlsByActivityType, which writes the disabled notices; the
        ' stored history is then put in the boxes.
        GetChatContentsFromSTM()
        ' Sets all localized captions, including btnAll's width, which the layout above left
        ' unset.
        CultureChanged()

    End Sub

    Private Sub frmChatView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Uses the same formulas as Load. Minimized windows are skipped so the panel gets no size
        ' from the minimized form. Changing the panel size raises pnlOutBG_Resize, which lays the
        ' boxes out again.
        If Me.WindowState <> FormWindowState.Minimized Then
            pnlOutBG.Width = Me.Width - (2.5 * xoffset)
            pnlOutBG.Height = Me.Height - pnlInputBG.Height - pnlOutBG.Top - (4 * yoffset)
        End If

    End Sub

    Private Sub frmChatView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' ShowCloseWindow returns True when it has shown the close dialog, and the close is then
        ' cancelled. After the dialog is confirmed, ShowCloseOptionsMessage sets m_bClosing and
        ' calls Close again; on that call ShowCloseWindow returns its default False and the close
        ' is not cancelled.
        e.Cancel = ShowCloseWindow()
    End Sub

    Private Function GetSessionChatEnabledColor(ByVal id As String) As Color

        'Redundant method now, kept to lessen changes in other portions of the code.
        GetSessionChatEnabledColor = BRAND.SES_A_BACKGROUND_COLOR

    End Function

    ''' <summary>
    ''' Sets each session's tab, box and label from its activity type: chat is possible unless the
    ''' session runs a round table or a telephone activity. Boxes that allow chat are coloured from
    ''' their chat_enabled property; the others turn grey and show a localized notice.
    ''' </summary>
    Private Sub DisableSesChatControlsByActivityType()
        Dim oSes As clsSession
        Dim iDisabledCount As Integer
        For i As Integer = 0 To APPMODEL.Sessions.Count - 1

            Dim bRoundtable As Boolean
            oSes = APPMODEL.Sessions.Values(i)
            ' Pairs the i-th session with the i-th entry of each SortedList by position, so the
            ' sorted key order of the lists must follow the order of APPMODEL.Sessions.Values.
            txtSes = CType(m_colTextboxes.GetByIndex(i), RichTextBox)
            lblSesLabel = CType(m_colSesLabels.GetByIndex(i), Label)
            btnSes = CType(m_colButtons.GetByIndex(i), CmdButton.CmdButton)
            bRoundtable = oSes.Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE)

            Dim bPhone As Boolean = oSes.Activity.Type.Equals(clsActivity.ACT_TELEPHONE)

            Dim bEnableChat As Boolean
            bEnableChat = Not bRoundtable And Not bPhone

            ' Read before Enabled is overwritten, because this old state decides whether the box
            ' still holds a disabled notice.
            Dim bWasDisabled As Boolean = Not btnSes.Enabled
            btnSes.Enabled = bEnableChat

            If bEnableChat Then
                ' Only a box that showed the disabled notice is emptied; the history of the others
                ' stays, also through the calls from EnableSessionChat and DisableSessionChat.
                If bWasDisabled Then txtSes.Text = ""
                oSes.Controller.GetAcceptedUsersCount()

                ' CBool of a missing property gives False, so a session without chat_enabled gets
                ' the disabled grey.
                If CBool(oSes.GetSTMProperty("chat_enabled")) Then
                    txtSes.BackColor = GetSessionChatEnabledColor(i.ToString)
                    lblSesLabel.BackColor = txtSes.BackColor
                Else
                    txtSes.BackColor = COLOR_DISABLED_BG
                    lblSesLabel.BackColor = COLOR_DISABLED_BG
                End If

                txtSes.Refresh()

            Else
                iDisabledCount = iDisabledCount + 1
                txtSes.ForeColor = Color.White
                txtSes.BackColor = Color.LightGray

                If bRoundtable Then
                    txtSes.Text = LOCAL.Text("CHAT_STATUS_DISABLEDBYRT", "Disabled by Round table discussion chat")
                End If
                If bPhone Then
                    txtSes.Text = LOCAL.Text("CHAT_STATUS_DISABLEDBYPHONE", "Disabled by Telephone activity")
                End If
                lblSesLabel.BackColor = txtSes.BackColor
            End If

        Next

        ' The Enable and Send buttons turn off only when every session is disabled; with two
        ' round-table sessions out of six, 2 < 6 keeps them on.
        btnEnableChat.Enabled = iDisabledCount < APPMODEL.Sessions.Count
        btnSend.Enabled = iDisabledCount < APPMODEL.Sessions.Count

    End Sub


    ''' <summary>
    ''' Switches a session's chat and chat UI properties off, sends it a clear-content message,
    ''' shows the All view and re-evaluates every session. m_bAskConfirmations is reset so closing
    ''' afterwards does not prompt.
    ''' </summary>
    Public Sub DisableSessionChat(ByVal oSes As clsSession)
        m_bAskConfirmations = False
        oSes.SetSTMProperty("chat_enabled", False, True, False)
        oSes.SetSTMProperty("UserInterface/Chat", False, True, False)
        SendClearChatContentMessages(oSes)
        ' If btnAll was already the last selected tab, TabClicked only keeps it Selected.
        TabClicked(btnAll)
        DisableSesChatControlsByActivityType()
    End Sub

    Public Sub EnableSessionChat(ByVal oSes As clsSession)
        ' The session takes over the classroom-wide chat_enabled value, so enabling a session
        ' follows the classroom setting and does not force chat on.
        Dim bChatEnabled As Boolean = CBool(MySTM.GetClassroomProperty("chat_enabled"))
        oSes.SetSTMProperty("chat_enabled", bChatEnabled, True, False)
        TabClicked(btnAll)
        DisableSesChatControlsByActivityType()

    End Sub

    ''' <summary>
    ''' Returns True, meaning cancel the close, only when the form is not closing yet and chat was
    ''' toggled, after showing the dialog; in every other case the function keeps its default False.
    ''' </summary>
    Private Function ShowCloseWindow() As Boolean
        If Not m_bClosing Then
            If m_bAskConfirmations Then
                ShowCloseOptionsMessage()
                ShowCloseWindow = True
            Else
                ShowCloseWindow = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies the localized texts again. The Enable button's caption follows its toggle state, and
    ''' the two captions follow the selected tab; before any tab is selected they keep their text.
    ''' </summary>
    Public Sub CultureChanged()
        Me.Text = LOCAL.Text("CHAT_TITLE", "Chat")


        btnAll.ButtonText = LOCAL.Text("CHAT_BTN_ALL", "All")
        ' Width follows the translated text plus 20 pixels, like the session tabs.
        btnAll.ButtonWidth = GetTextLength(btnAll.ButtonText) + 20

        btnClear.ButtonToolTip = LOCAL.Text("CHAT_TTIP_CLEAR", "Clear chat contents")
        btnPrint.ButtonToolTip = LOCAL.Text("CHAT_TTIP_PRINT", "Print chat contents")
        btnSave.ButtonToolTip = LOCAL.Text("CHAT_TTIP_SAVE", "Save chat contents")
        btnCharMap.ButtonToolTip = LOCAL.Text("CHAT_TTIP_CHARMAP", "Open Character Map")
        btnClose.ButtonText = LOCAL.Text("CHAT_BTN_CLOSE", "Close")

        If btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then
            btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_DISABLE", "Disable")
        Else
            btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_ENABLE", "Enable")
        End If
        btnSend.ButtonText = LOCAL.Text("CHAT_BTN_SEND", "Send")

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then

            lblEnableChat.Text = LOCAL.Text("CHAT_ENABLEDISABLE_ALL", "Enable/Disable students chatting in all sessions")
            lblSendChat.Text = LOCAL.Text("CHAT_WRITE_ALL", "Write text to send to all students")

        Else
            If m_sSelectedID IsNot Nothing Then
                Dim sName As String = CType((m_colButtons.Item(m_sSelectedID)), CmdButton.CmdButton).ButtonText

                lblEnableChat.Text = LOCAL.Text("CHAT_ENABLEDISABLE_SES", "Enable/Disable students chatting in session:") & "   " & sName
                lblSendChat.Text = LOCAL.Text("CHAT_WRITE_SES", "Write text to send to students in session:") & "   " & sName
            End If
        End If

        Me.Refresh()

    End Sub

    Private Sub ShowCloseOptionsMessage()

        ' The dialog is created once and owned by this form, so it opens over it.
        If fCloseDlg Is Nothing Then fCloseDlg = New frmChatCloseDialog With {.Owner = Me}

        ' On Cancel the dialog is released and the form stays open, because ShowCloseWindow still
        ' returns True.
        If fCloseDlg.ShowDialog() = DialogResult.Cancel Then
            fCloseDlg.Close()
            fCloseDlg.Dispose()
            fCloseDlg = Nothing
            Exit Sub
        End If

        If fCloseDlg.DisableChat Then MySTM.SetClassroomProperty("chat_enabled", False, True, True)
        ' The chat view property is set to the opposite of the dialog's CloseView choice.
        MySTM.SetClassroomProperty("UserInterface/Chat", Not fCloseDlg.CloseView, True, True)
        If fCloseDlg.ClearHistory Then SendClearChatContentMessages(Nothing)

        ' With ClearHistory the stored history of every non-round-table session is removed;
        ' otherwise the current RTF of each box is stored for the next opening.
        UpdateChatContentsToSTM(fCloseDlg.ClearHistory)

        fCloseDlg.Dispose()
        fCloseDlg = Nothing

        ' Must be set before Close so the Closing handler lets this close through and WriteStatus
        ' stops writing.
        m_bClosing = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends a clear-content chat message from this workstation. Nothing sends it through the
    ''' SendChat overload without a session, which ShowCloseOptionsMessage uses for all sessions; a
    ''' session sends it to that session only.
    ''' </summary>
    Private Sub SendClearChatContentMessages(ByVal oSes As clsSession)
        Dim oMsg As New GUIMessages.ChatMessage
        oMsg.Type = GUIMessages.ChatMessage.ChatMessageType.ClearContent
        oMsg.Message = ""
        oMsg.SenderUniqueID = MYWORKSTATION.ID
        oMsg.SenderName = APPMODEL.TutorPreference.Name
        If oSes IsNot Nothing Then
            MySTM.SendChat(oSes, oMsg)
        Else
            MySTM.SendChat(oMsg)
        End If
    End Sub

    ''' <summary>
    ''' Selects one tab and clears the others, records its Tag in m_sSelectedID and writes session
    ''' captions. For btnAll those captions are then replaced by UpdateTextboxes, which must run
    ''' after them.
    ''' </summary>
    Private Sub UpdateTabButtons(ByVal cSelected As CmdButton.CmdButton)
        Dim c As CmdButton.CmdButton
        For Each c In Me.m_colButtons.Values
            If c Is cSelected Then
                c.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
                m_sSelectedID = c.Tag.ToString
                lblEnableChat.Text = LOCAL.Text("CHAT_ENABLEDISABLE_SES", "Enable/Disable students chatting in session:") & "   " & cSelected.ButtonText
                lblSendChat.Text = LOCAL.Text("CHAT_WRITE_SES", "Write text to send to students in session:") & "   " & cSelected.ButtonText

            Else
                c.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
            End If
        Next c

        UpdateTextboxes(cSelected.Tag.ToString)

    End Sub

    ''' <summary>
    ''' In the All view lays every box out in the 3x2 grid at the panel's current size; otherwise
    ''' the selected box fills the panel and is brought in front of the others, which stay behind
    ''' it.
    ''' </summary>
    Private Sub UpdateTextboxes(ByVal sSelectedID As String)
        Dim r As RichTextBox
        Dim i As Integer
        Dim l As New Label


        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then


            lblEnableChat.Text = LOCAL.Text("CHAT_ENABLEDISABLE_ALL", "Enable/Disable students chatting in all sessions")
            lblSendChat.Text = LOCAL.Text("CHAT_WRITE_ALL", "Write text to send to all students")
            For Each r In Me.m_colTextboxes.Values
                r.Size = New Size((pnlOutBG.Width) / 3, (pnlOutBG.Height) / 2)

                i = CInt(Val(r.Tag))
                If (i >= 0) And (i < 3) Then
                    r.Left = r.Width * i
                    r.Top = 0
                Else
                    r.Left = r.Width * (i - 3)
                    r.Top = r.Height
                End If

                l = CType(Me.m_colSesLabels(r.Tag), Label)
                ' Puts the label 2 pixels inside the box's bottom-right corner; a 300x150 box at
                ' (300, 0) with a 60x16 label puts the label at (538, 132).
                l.Location = New Point((r.Left + r.Width) - l.Width - 2, (r.Top + r.Height) - l.Height - 2)

                l.ForeColor = Color.Black
                l.BringToFront()
                ' Moves the caret to the end so the newest message is in view.
                r.SelectionStart = r.TextLength
                r.SelectionLength = 0
                r.Select()
            Next r


        Else

            For Each r In Me.m_colTextboxes.Values
                ' Compares the tags as numbers. The All tag "7" matches no box, but that case uses
                ' the grid branch above.
                If Val(r.Tag) = Val(sSelectedID) Then
                    r.Location = New Point(0, 0)
                    r.Size = New Size(pnlOutBG.Width, pnlOutBG.Height)
                    r.BringToFront()
                    r.SelectionStart = r.TextLength
                    r.SelectionLength = 0
                    r.Select()
                    r.Refresh()
                    l = CType(Me.m_colSesLabels(r.Tag), Label)

                    l.Location = New Point((r.Left + r.Width) - l.Width - 2, (r.Top + r.Height) - l.Height - 2)
                    l.BringToFront()
                End If
            Next r

        End If
        Me.pnlOutBG.Refresh()

        ' Focus goes back to the input after every layout change so the tutor can keep typing.
        txtInput.Focus()

    End Sub

    ''' <summary>
    ''' Selects the tab of Model.ChatGroup when it has the runtime type of the active session and
    ''' its ID is a tab key; any other group selects the All tab.
    ''' </summary>
    Public Sub UpdateGroup()

        Dim btnSel As New CmdButton.CmdButton

        If Model.ChatGroup.GetType Is APPMODEL.ActiveSession.GetType Then

            Dim oSelSes As clsSession = CType(Me.Model.ChatGroup, clsSession)
            If m_colButtons.ContainsKey(oSelSes.ID.ToString) Then
                btnSel = CType(m_colButtons(oSelSes.ID.ToString), CmdButton.CmdButton)
                TabClicked((btnSel))
            Else
                TabClicked(btnAll)
            End If

        Else
            TabClicked(btnAll)
        End If

    End Sub

    ''' <summary>
    ''' Shows a session's chat state: the Enable toggle and its caption and the colours of its box
    ''' and label. In the All view it is called once per box, so the toggle ends up showing the same
    ''' new value each time.
    ''' </summary>
    Private Sub UpdateActivationDependentControls(ByVal oSesID As String, ByVal bActivate As Boolean)

        Dim oSes As clsSession = APPMODEL.Sessions(oSesID)
        Dim t As RichTextBox = CType(m_colTextboxes(oSesID), RichTextBox)
        Dim l As Label = CType(m_colSesLabels(oSesID), Label)

        ' Round-table sessions are left untouched here, including the Enable button state and text.
        If Not oSes.Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
            If bActivate Then
                btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
                btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_DISABLE", "Disable")
                t.BackColor = GetSessionChatEnabledColor(oSes.ID)
                l.BackColor = t.BackColor
            Else
                btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
                btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_ENABLE", "Enable")
                t.BackColor = COLOR_DISABLED_BG
                l.BackColor = COLOR_DISABLED_BG
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only plain messages (ChatMessageNone) are shown; clear-content and other types are ignored
    ''' here. A message goes to the box of the sender's session, and a session with no box adds
    ''' nothing but still returns focus to the input.
    ''' </summary>
    Public Sub ChatMessageReceived(ByVal oSender As clsUser, ByVal oMsg As GUIMessages.ChatMessage)
        If (oSender IsNot Nothing) AndAlso (oMsg IsNot Nothing) AndAlso (oMsg.Type = GUIMessages.ChatMessage.ChatMessageType.ChatMessageNone) Then

            If m_colTextboxes.ContainsKey(oSender.Session.ID.ToString) Then

                Dim t As RichTextBox
                t = CType(Me.m_colTextboxes(oSender.Session.ID.ToString), RichTextBox)

                ' Messages for round-table sessions are dropped, and focus goes back to the input.
                If APPMODEL.Sessions(CStr(t.Tag)).Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
                    txtInput.Focus()
                    Exit Sub
                End If

                ' Each insert first moves the selection to the end, so assigning SelectedText
                ' appends and the font and colour apply to the new text only.
                t.SelectionStart = t.TextLength
                t.SelectionLength = 0
                t.SelectionFont = New Font("MS Sans Serif", 9, FontStyle.Bold)

                ' The tutor's own lines get a blue "> name - " prefix and others a black "< name -
                ' " prefix, so tutor "Ann" sending "hi" shows "> Ann - hi".
                If oSender.ID = MYWORKSTATION.ID Then
                    t.SelectionColor = Color.Blue
                    t.SelectedText = "> " & oSender.Name & " - "
                Else
                    t.SelectionColor = Color.Black
                    t.SelectedText = "< " & oSender.Name & " - "
                End If

                t.SelectionStart = t.TextLength
                t.SelectionLength = 0
                t.SelectionColor = Color.Black
                t.SelectionFont = New Font("MS Sans Serif", 9, FontStyle.Regular)
                t.SelectedText = oMsg.Message.ToString & vbCrLf
                t.SelectionStart = t.TextLength
                t.SelectionLength = 0
                t.Select()
            End If

            txtInput.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Asks for a file name and saves one box. iFilterIndex is ByRef so the format the user picks
    ''' is carried into the next call. It returns True on success; on cancel it sets bCanceled and
    ''' returns the default False; argument and IO errors are logged, shown in a message box and
    ''' return False.
    ''' </summary>
    Private Function SaveContents(ByVal t As RichTextBox, ByVal sFileName As String, ByVal sSessionLabel As String, ByRef iFilterIndex As Integer, ByRef bCanceled As Boolean) As Boolean
        Dim sErrorText As String = ""
        Dim bMsgTitle As String

        Dim fDialog As New SaveFileDialog
        Try
            bMsgTitle = LOCAL.Text("CHAT_SAVE_TITLE_1", "Saving chat contents") & "    " & LOCAL.Text("CHAT_SAVE_TITLE_2", "Session:") & " " & sSessionLabel
            WriteStatus(bMsgTitle, False)

            fDialog.FileName = sFileName
            fDialog.Filter = "Rich Text Format (*.rtf)|*.rtf|Text only (*.txt)|*.txt"
            fDialog.FilterIndex = iFilterIndex
            fDialog.InitialDirectory = APPMODEL.TutorPreference.ClassDirectory
            fDialog.Title = bMsgTitle
            fDialog.AddExtension = True
            fDialog.DefaultExt = "rtf"

            If (fDialog.ShowDialog = DialogResult.Cancel) Then
                bCanceled = True
                Exit Function
            End If

            sFileName = fDialog.FileName
            iFilterIndex = fDialog.FilterIndex
            APPLOG.WriteLine("Saving chat contents. Filename: " & sFileName)
            ' Filter entry 1 is RTF and keeps formatting; any other choice writes plain text.
            If fDialog.FilterIndex = 1 Then
                t.SaveFile(sFileName, RichTextBoxStreamType.RichText)
            Else
                t.SaveFile(sFileName, RichTextBoxStreamType.PlainText)
            End If

            APPLOG.WriteLine("Chat contents saved. Filename: " & sFileName)
            Return True

        Catch ex As ArgumentException
            sErrorText = ex.Message
        Catch ex1 As IO.IOException
            sErrorText = ex1.Message
        End Try

        APPLOG.WriteLine("Saving chat contents failed. Filename: " & sFileName & "  EXCEPTION: " & sErrorText)
        MessageBox.Show(LOCAL.Text("CHAT_SAVE_FAILED", "Saving chat contents failed.") & " " & vbNewLine & vbNewLine & sErrorText, _
                        BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                        MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        Return False

    End Function

    ''' <summary>
    ''' Asks for printer settings once, then prints the selected box, or in the All view each
    ''' session box as its own job with those settings. The print handlers run while Print is
    ''' called, so m_tPrintSource and m_sPrintingText are set before each call.
    ''' </summary>
    Private Sub PrintContents()

        Dim oPrinterSettings As New System.Drawing.Printing.PrinterSettings


        ' A new document is made for each print, and the dialog is given it so the dialog's
        ' choices apply to it.
        pdoc = New System.Drawing.Printing.PrintDocument

        If m_PrinterDialog Is Nothing Then m_PrinterDialog = New System.Windows.Forms.PrintDialog


        With m_PrinterDialog
            .ShowNetwork = True
            ' Allows the Selection print range, which pdoc_BeginPrint uses to print only the
            ' selected text.
            .AllowSelection = True
            .Document = pdoc
            .PrinterSettings = CType(oPrinterSettings, System.Drawing.Printing.PrinterSettings)
            If .ShowDialog = DialogResult.Cancel Then
                WriteStatus(LOCAL.Text("CHAT_PRINT_CANCELED", "Printing chat contents canceled"), False)
                Exit Sub
            End If
        End With

        ' Takes over the settings the user chose in the dialog for every job below.
        oPrinterSettings = m_PrinterDialog.PrinterSettings


        Dim oSesBox As RichTextBox

        Dim sSesTitle As String
        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then
            For Each oSesBox In m_colTextboxes.Values
                m_tPrintSource = oSesBox
                sSesTitle = CType(m_colButtons.Item(oSesBox.Tag.ToString), CmdButton.CmdButton).ButtonText
                m_sPrintingText = LOCAL.Text("CHAT_PRINTING", "Printing chat contents") & " " & LOCAL.Text("CHAT_PRINTING_SES", "Session:") & " " & sSesTitle
                pdoc.DocumentName = LOCAL.Text("CHAT_PRINT_LABEL", "Chat contents of session") & " " & sSesTitle
                pdoc.PrinterSettings = oPrinterSettings
                pdoc.Print()
            Next
        Else
            m_tPrintSource = CType(m_colTextboxes.Item(m_sSelectedID), RichTextBox)
            sSesTitle = CType(m_colButtons.Item(m_sSelectedID), CmdButton.CmdButton).ButtonText
            m_sPrintingText = LOCAL.Text("CHAT_PRINTING", "Printing chat contents") & " " & LOCAL.Text("CHAT_PRINTING_SES", "Session:") & " " & sSesTitle
            pdoc.DocumentName = LOCAL.Text("CHAT_PRINT_LABEL", "Chat contents of session") & " " & sSesTitle
            pdoc.PrinterSettings = oPrinterSettings
            pdoc.Print()
        End If

    End Sub

    ''' <summary>
    ''' Used on the confirmed close path to store or remove each session's history in STM.
    ''' </summary>
    Private Sub UpdateChatContentsToSTM(ByVal bRemove As Boolean)

        Dim r As RichTextBox
        Dim oSes As clsSession

        For Each r In Me.m_colTextboxes.Values
            oSes = APPMODEL.Sessions(CStr(r.Tag))
            ' Round-table sessions are skipped. bRemove True deletes the stored history; False stores
            ' the current RTF of the box.
            If Not oSes.Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
                Select Case (bRemove)
                    Case True
                        oSes.RemoveSTMProperty("chat_contents", False)

                    Case Else
                        oSes.SetSTMProperty("chat_contents", r.Rtf, False, False)

                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads each session's stored RTF into its box. A session without stored history keeps
    ''' whatever DisableSesChatControlsByActivityType left in its box.
    ''' </summary>
    Private Sub GetChatContentsFromSTM()

        Dim r As RichTextBox
        Dim oSes As clsSession

        For Each r In Me.m_colTextboxes.Values
            oSes = APPMODEL.Sessions(r.Tag.ToString)
            ' Round-table sessions are never restored from stored history, so their boxes keep the
            ' disabled notice.
            If Not oSes.Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
                Dim sChatContents As String = CStr(oSes.GetSTMProperty("chat_contents"))
                If sChatContents IsNot Nothing Then
                    r.Rtf = sChatContents
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Status text that clears itself through tmrStatus.
    ''' </summary>
    Public Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean)
        WriteStatus(sText, bHilight, True)
    End Sub

    ''' <summary>
    ''' Nothing is written while the application shuts down or the form is closing. The timer is
    ''' stopped first so an earlier tick cannot clear the new text early, and it restarts only for
    ''' non-empty text with automatic clearing.
    ''' </summary>
    Public Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)

        If Not APPMODEL.ApplicationShuttingDown AndAlso Not m_bClosing Then
            tmrStatus.Enabled = False
            lblStatus.Text = sText
            If bHilight Then
                lblStatus.ForeColor = Color.Red
            Else
                lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
            End If

            If lblStatus.Text.Length > 0 Then
                If bClearAutomaticly Then tmrStatus.Enabled = True
            End If


            lblStatus.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' The application model whose ChatGroup UpdateGroup reads to choose a tab.
    ''' </summary>
    Public Property Model() As clsAppModel
        Get
            Model = m_oModel
        End Get
        Set(ByVal Value As clsAppModel)
            m_oModel = Value
        End Set
    End Property


    ''' <summary>
    ''' Handles clicks on btnAll through Handles and on session tabs through AddHandler, and is
    ''' called directly as well. The Static ch keeps the last selected tab for this form; clicking
    ''' it again would untoggle it, so its state is forced back to Selected.
    ''' </summary>
    Private Sub TabClicked(ByVal sender As Object) Handles btnAll.ButtonMouseClick
        Static ch As CmdButton.CmdButton

        Dim cSelected As CmdButton.CmdButton = CType(sender, CmdButton.CmdButton)
        If ch Is sender Then
            'prevent from unselect the current selection
            cSelected.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
        Else
            UpdateTabButtons((cSelected))


            Dim bChatEnabled As Boolean

            ' The All view shows the classroom-wide chat_enabled value on the Enable toggle, a
            ' session view that session's value.
            If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then
                bChatEnabled = CBool(MySTM.GetClassroomProperty("chat_enabled"))
                If bChatEnabled Then
                    btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
                    btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_DISABLE", "Disable")
                Else
                    btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
                    btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_ENABLE", "Enable")
                End If
            Else
                Dim oSes As clsSession
                oSes = APPMODEL.Sessions(CStr(CType(sender, CmdButton.CmdButton).Tag))


                bChatEnabled = CBool(oSes.GetSTMProperty("chat_enabled"))
                If bChatEnabled Then
                    btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
                    btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_DISABLE", "Disable")
                Else
                    btnEnableChat.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
                    btnEnableChat.ButtonText = LOCAL.Text("CHAT_BTN_ENABLE", "Enable")
                End If
            End If
            ' Updated only after a real switch, so the next click on the same tab is caught above.
            ch = cSelected
        End If

    End Sub

    ''' <summary>
    ''' Flips chat_enabled: in the All view for the classroom and every non-round-table session,
    ''' otherwise for the selected session only. Starting from a classroom True, every such session
    ''' becomes False and its box turns grey. Afterwards closing the form asks for confirmation.
    ''' </summary>
    Private Sub btnEnableChat_ButtonMouseClick(ByVal sender As Object) Handles btnEnableChat.ButtonMouseClick

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then

            ' Switch classroom chat_enabled property value.
            Dim bEnableChat As Boolean = CBool(MySTM.GetClassroomProperty("chat_enabled"))
            MySTM.SetClassroomProperty("chat_enabled", Not bEnableChat, False, False)

            ' Set chat_enabled property for all student workstations.
            Dim oSes As clsSession
            For Each oSes In APPMODEL.Sessions.Values
                If Not oSes.Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
                    oSes.SetSTMProperty("chat_enabled", Not bEnableChat, True, False)
                End If
            Next

            ' Update the session controls depending on the new property value.
            Dim oSesBox As RichTextBox
            For Each oSesBox In m_colTextboxes.Values
                UpdateActivationDependentControls(oSesBox.Tag.ToString, Not bEnableChat)
            Next

        Else
            Dim oUserSes As clsSession = APPMODEL.Sessions(m_sSelectedID)
            Dim bEnableChat As Boolean = CBool(oUserSes.GetSTMProperty("chat_enabled"))
            oUserSes.SetSTMProperty("chat_enabled", Not bEnableChat, True, False)
            UpdateActivationDependentControls(m_sSelectedID, Not bEnableChat)

        End If

        Me.m_bAskConfirmations = True

    End Sub

    Private Sub btnSend_ButtonMouseClick(ByVal sender As Object) Handles btnSend.ButtonMouseClick

        ' An empty input sends nothing and changes no status.
        If txtInput.Text.Length = 0 Then Exit Sub

        Dim oMsg As New GUIMessages.ChatMessage

        oMsg.Type = GUIMessages.ChatMessage.ChatMessageType.ChatMessageNone
        oMsg.Message = txtInput.Text
        oMsg.SenderUniqueID = MYWORKSTATION.ID
        oMsg.SenderName = APPMODEL.TutorPreference.Name

        Dim bChatSent As Boolean

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then
            bChatSent = MySTM.SendChat(oMsg)
            If bChatSent Then
                ' The single broadcast is echoed locally into every session box by pointing
                ' MYWORKSTATION.Session at each session in turn. Afterwards it is left on the last
                ' session. Boxes of round-table sessions reject the echo in ChatMessageReceived.
                For Each oClsSes As clsSession In APPMODEL.Sessions.Values

                    MYWORKSTATION.Session = oClsSes
                    ChatMessageReceived(MYWORKSTATION, oMsg)
                Next
            End If

        Else

            Dim oUserSes As clsSession
            oUserSes = APPMODEL.Sessions(m_sSelectedID)
            bChatSent = MySTM.SendChat(oUserSes, oMsg)
            If bChatSent Then
                ' Points the workstation at the selected session so ChatMessageReceived writes the
                ' echo into that session's box.
                MYWORKSTATION.Session = APPMODEL.Sessions(m_sSelectedID)
                ChatMessageReceived(MYWORKSTATION, oMsg)
            End If
        End If


        ' Clear text input after send operation.
        If bChatSent Then
            txtInput.Text = ""
            WriteStatus(LOCAL.Text("CHAT_SENDING_DONE", "Sending chat done"), False)
        Else
            WriteStatus(LOCAL.Text("CHAT_SENDING_FAILED", "Sending chat failed"), True)
        End If

        txtInput.Focus()

    End Sub

    ''' <summary>
    ''' Sends a clear-content message and empties the local box or boxes. The SendChat result is not
    ''' checked, so the local boxes are cleared either way.
    ''' </summary>
    Private Sub btnClear_ButtonMouseClick(ByVal sender As Object) Handles btnClear.ButtonMouseClick

        Dim oMsg As New GUIMessages.ChatMessage


        oMsg.Type = GUIMessages.ChatMessage.ChatMessageType.ClearContent
        oMsg.Message = ""
        oMsg.SenderUniqueID = MYWORKSTATION.ID
        oMsg.SenderName = APPMODEL.TutorPreference.Name

        Dim t As RichTextBox

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then
            MySTM.SendChat(oMsg)
            For Each t In m_colTextboxes.Values
                ' Local boxes of round-table sessions keep their text, even though the clear message
                ' goes to all sessions.
                If Not APPMODEL.Sessions(CStr(t.Tag)).Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
                    t.Text = ""
                End If
            Next
        Else

            Dim oUserSes As clsSession = APPMODEL.Sessions(m_sSelectedID)
            MySTM.SendChat(oUserSes, oMsg)
            CType(m_colTextboxes.Item(m_sSelectedID), RichTextBox).Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Starts the Windows character map from the system directory through the shell.
    ''' </summary>
    Private Sub btnCharMap_ButtonMouseClick(ByVal sender As Object) Handles btnCharMap.ButtonMouseClick
        Dim psi As New ProcessStartInfo
        With psi
            .UseShellExecute = True
            .WorkingDirectory = Environment.CurrentDirectory
            .FileName = Environment.SystemDirectory & "\charmap.exe"
            System.Diagnostics.Process.Start(psi)
        End With
    End Sub


    Private Sub btnSave_ButtonMouseClick(ByVal sender As Object) Handles btnSave.ButtonMouseClick
        ' Save chat contents of sessions.
        Static ci As Integer

        Dim r As Boolean
        Dim bCanceled As Boolean

        Dim t As RichTextBox
        Dim sSessionLabel As String
        Dim sFileName As String

        If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected Then

            ' One save dialog per session box; cancelling one stops the rest.
            For Each t In m_colTextboxes.Values
                sSessionLabel = CType(m_colButtons.Item(t.Tag.ToString), CmdButton.CmdButton).ButtonText
                sFileName = LOCAL.Text("CHAT_DEFAULT_FILENAME", "Chat of session") & " " & sSessionLabel
                r = SaveContents(t, sFileName, sSessionLabel, ci, bCanceled)
                If bCanceled Then Exit For
            Next

        Else
            sSessionLabel = CType(m_colButtons.Item(m_sSelectedID), CmdButton.CmdButton).ButtonText
            sFileName = LOCAL.Text("CHAT_DEFAULT_FILENAME", "Chat of session") & " " & sSessionLabel
            t = CType(m_colTextboxes.Item(m_sSelectedID), RichTextBox)
            r = SaveContents(t, sFileName, sSessionLabel, ci, bCanceled)
        End If

        ' The status reflects only the last box handled; failures of earlier boxes were already
        ' shown in their own message boxes.
        If bCanceled Then
            WriteStatus(LOCAL.Text("CHAT_SAVE_CANCELED", "Saving chat contents canceled"), False)
        ElseIf r Then
            WriteStatus(LOCAL.Text("CHAT_SAVED", "Chat contents saved"), False)
        Else
            WriteStatus(LOCAL.Text("CHAT_SAVE_FAILED", "Saving chat contents failed"), True)
        End If
    End Sub

    Private Sub btnPrint_ButtonMouseClick(ByVal sender As Object) Handles btnPrint.ButtonMouseClick
        PrintContents()
    End Sub

    Private Sub btnClose_ButtonMouseClick(ByVal sender As Object) Handles btnClose.ButtonMouseClick
        ' When no confirmation is pending the form closes at once; Closing then calls
        ' ShowCloseWindow again, which still returns False.
        If ShowCloseWindow() = False Then
            Me.Close()
        End If
    End Sub


    Private Sub txtInput_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        ' Enter sends the input just like the Send button.
        If e.KeyCode = Keys.Enter Then
            btnSend_ButtonMouseClick(Me.btnSend)
        End If
    End Sub

    Private Sub txtInput_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtInput.DragEnter
        ' Only dragged text is accepted, and a drop replaces the whole input content.
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txtInput_DragDragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtInput.DragDrop
        If e.Data.GetDataPresent(DataFormats.Text) Then
            txtInput.Text = e.Data.GetData(DataFormats.Text)
        End If
    End Sub

    Private Sub txtInput_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles txtInput.LinkClicked
        APPLOG.WriteLine("Opening chat window link     " & e.LinkText)
        ' The link text is logged and passed to clsProcessStarter; the instance is not kept.
        Dim p As New clsProcessStarter(e.LinkText)
    End Sub

    Private Sub ContextMenuStripSendChatPaste_Click(sender As Object, e As EventArgs) Handles ContextMenuStripSendChatPaste.Click

        ' Pastes as plain text, then sets the whole input to the font name and size kept in the
        ' constructor, so the pasted part carries no source formatting.
        Dim currentFormat = DataFormats.GetFormat(DataFormats.Text)
        Me.txtInput.Paste(currentFormat)
        Me.txtInput.SelectAll()
        Me.txtInput.SelectionFont = New Font(Me.currentFont.Name, Me.currentFont.Size)
        Me.txtInput.DeselectAll()
        Me.txtInput.ScrollToCaret()

    End Sub


    Private Sub txtInput_TextChanged(sender As Object, e As EventArgs) Handles txtInput.TextChanged


    End Sub

    Private Sub pdoc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles pdoc.BeginPrint
        ' No automatic clearing, so the status stays until pdoc_EndPrint replaces it.
        WriteStatus(m_sPrintingText, False, False)

        ' RichTextBox text separates lines with Lf, so splitting on it gives one entry per line;
        ' an empty box still gives one empty line and prints one blank page.
        If m_PrinterDialog.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.Selection Then
            m_LinesToPrint = m_tPrintSource.SelectedText.Split(ControlChars.Lf)
        Else
            m_LinesToPrint = m_tPrintSource.Text.Split(ControlChars.Lf)
        End If
        ' Reset for each job, because in the All view the same document prints several boxes one
        ' after another.
        m_iLinesPrinted = 0
        Dim i As Integer

        For Each Line As String In m_LinesToPrint
            m_LinesToPrint(i) = Line.TrimEnd(ControlChars.Lf)
            i += 1
        Next
    End Sub

    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Dim xPos As Integer = e.MarginBounds.Left
        Dim yPos As Integer = e.MarginBounds.Top

        While m_iLinesPrinted < m_LinesToPrint.Length

            e.Graphics.DrawString(m_LinesToPrint(m_iLinesPrinted), New Font("Microsoft Sans Serif", 9, FontStyle.Regular), Brushes.Black, xPos, yPos)
            yPos = yPos + 15
            m_iLinesPrinted += 1
            If yPos >= e.MarginBounds.Bottom Then
                ' More pages are requested only when lines remain; a page filled exactly by the
                ' last line ends the job.
                e.HasMorePages = m_iLinesPrinted < m_LinesToPrint.Length
                Exit While
            Else
                e.HasMorePages = False
            End If
        End While
    End Sub

    Private Sub pdoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles pdoc.EndPrint
        ' This status clears itself, unlike the one from pdoc_BeginPrint.
        WriteStatus(LOCAL.Text("CHAT_PRINTING_READY", "Printing ready"), False)
    End Sub

    ''' <summary>
    ''' Pressing the mouse on a session box selects that session's tab, as clicking its tab would.
    ''' </summary>
    Private Sub txtSes_Click(sender As System.Object, e As MouseEventArgs) Handles txtSes.MouseDown

        Dim r As RichTextBox = CType(sender, RichTextBox)

        ' Clicking the box of a round-table session does not select its tab; focus returns to the
        ' input.
        If APPMODEL.Sessions(CStr(r.Tag)).Activity.Type.Equals(clsActivity.ACT_ROUND_TABLE) Then
            txtInput.Focus()
            Exit Sub
        End If

        Dim btnSel As CmdButton.CmdButton

        btnSel = CType(m_colButtons.Item(CStr(r.Tag)), CmdButton.CmdButton)
        TabClicked((btnSel))


    End Sub

    Private Sub txtSes_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles txtSes.LinkClicked
        APPLOG.WriteLine("Opening chat window link     " & e.LinkText)
        Dim p As New clsProcessStarter(e.LinkText)

    End Sub

    ''' <summary>
    ''' Lays out the boxes again for the current view and puts Clear, Print and Save above the
    ''' panel's right end, each 2 pixels over its neighbour. A panel at left 10 and 760 wide with
    ''' 30-pixel buttons puts Clear at x 735, Print at 707 and Save at 679.
    ''' </summary>
    Private Sub pnlOutBG_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlOutBG.Resize


        If Me.WindowState <> FormWindowState.Minimized Then
            UpdateTextboxes(m_sSelectedID)

            btnClear.Location = New Point(pnlOutBG.Left + pnlOutBG.Width - btnClear.ButtonWidth - 5, pnlOutBG.Top - btnClear.Height - 3)
            btnPrint.Location = New Point(btnClear.Left - btnPrint.ButtonWidth + 2, btnClear.Top)
            btnSave.Location = New Point(btnPrint.Left - btnSave.ButtonWidth + 2, btnClear.Top)
            ' Save is brought to the front so the overlapping group keeps the same stacking order.
            btnSave.BringToFront()
        End If
    End Sub


    Private Sub tmrStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' Clears the status text that WriteStatus set with automatic clearing.
        Me.lblStatus.Text = ""
    End Sub


End Class
