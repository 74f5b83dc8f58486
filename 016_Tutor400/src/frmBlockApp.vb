' Drives a form where the operator picks a target (all students, one session or one accepted user)
' and sets which applications that target may run. Two check-box list views hold application
' names: one for denied apps and one for allowed apps. Checking or unchecking an item sends the
' whole checked set of that list to STM, and the two toggle buttons send the block mode. Names
' come from STM's stored lists, from the open applications reported by students, from typed input,
' from drag and drop between the lists, and from ".APL" files of "name;0/1" lines. The
' m_bUpdatingAppList flag stops check changes made by code from being sent back to STM.
Imports System.Windows.Forms
Imports CmdButton.CmdButton
Imports System.IO
Imports System.Text
Imports STM.Objects
Imports CMCCommon.CMCCommonDefs
Imports STM

Public Class frmBlockApp

    ''' <summary>
    ''' Stays False until Load has finished, so the target combo's SelectedIndexChanged handler
    ''' ignores the selections that FillCombo makes while the form is still being built.
    ''' </summary>
    Private m_bFormLoaded As Boolean
    ''' <summary>
    ''' While True, AppsList_ItemChecked does not send the list to STM; code that adds items or sets
    ''' check marks raises it first so only operator clicks are sent.
    ''' </summary>
    Private m_bUpdatingAppList As Boolean
    ''' <summary>
    ''' The file name last used by SaveListContents, offered again in the next save dialog. It is
    ''' shared by both lists and kept only while this form instance lives.
    ''' </summary>
    Private m_sCurrentAppListFileName As String = ""

    ' Targets are: all students, sessions and users.
    Private TargetObjects As New SortedList

    ' Buttons
    Private WithEvents btnDeny As New CmdButton.CmdButton
    Private WithEvents btnAllow As New CmdButton.CmdButton
    Private WithEvents btnOpenFileA As New CmdButton.CmdButton
    Private WithEvents btnOpenFileD As New CmdButton.CmdButton
    Private WithEvents btnSaveFileA As New CmdButton.CmdButton
    Private WithEvents btnSaveFileD As New CmdButton.CmdButton
    Private WithEvents btnAddOpenApps As New CmdButton.CmdButton
    Private WithEvents btnAddByHand As New CmdButton.CmdButton
    Private WithEvents btnClose As New CmdButton.CmdButton

    ''' <summary>
    ''' Read once when the instance is created; both the caption panel and the bottom panel use this
    ''' brand colour.
    ''' </summary>
    Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor()

    ''' <summary>
    ''' Builds the whole layout in code: each position is worked out from controls placed earlier,
    ''' so the order of the blocks below matters. After layout it applies the texts, sizes the form,
    ''' sets anchors, shows the current block mode and asks the students for their open
    ''' applications.
    ''' </summary>
    Private Sub frmBlockApp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR

        ' Caption
        pnlCaption.Location = New Point(0, 10)
        pnlCaption.BackColor = CAPTION_BG_COLOR

        ' Label and combo for target selection
        lblCaption.Location = New Point(20, 10)
        ' The target label sits 10 px below the caption label, and the combo is raised 3 px so its
        ' text lines up with the label text.
        lblTarget.Location = New Point(lblCaption.Left, lblCaption.Top + lblCaption.Height + 10)
        cboTarget.Top = lblTarget.Top - 3
        ' The caption panel grows to hold the combo plus a 10 px margin, and the buttons and group
        ' boxes below are placed from this height.
        pnlCaption.Height = cboTarget.Top + cboTarget.Height + 10

        ' 1/3 Add Open Applications
        With btnAddOpenApps
            .ButtonText = ""
            Me.Controls.Add(btnAddOpenApps)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 58
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            ' With the caption label at x=20 and a list area 470 wide, this puts the button's
            ' right edge at x=480, inside the right edge of the denied group box at 16+470=486.
            .Location = New Point(lblCaption.Left + 470 - .Width - 10, pnlCaption.Top + pnlCaption.Height + 14)
        End With

        ' 2/3 Add by-hand
        With btnAddByHand
            .ButtonText = ""
            Me.Controls.Add(btnAddByHand)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 74
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            ' The by-hand button sits directly to the left of the open-apps button, on the same
            ' row.
            .Location = New Point(btnAddOpenApps.Left - .Width, btnAddOpenApps.Top)
        End With

        ' Fill combo box with targets
        FillCombo()

        ' 2/3 Group box for denied applications
        gbDenied.Location = New Point(lblTarget.Left - 4, btnAddOpenApps.Top + btnAddOpenApps.Height + 2)
        ' The 470 px width is the base for both group boxes, both list views and, through btnDeny,
        ' the width of the form.
        gbDenied.Width = 470

        ' Info label for denied apps
        With lblDenied
            .Location = New Point(10, 20)
            .AutoSize = False
            ' Two lines of text high, so the translated hint can wrap; width leaves the same 10 px
            ' margin on both sides.
            .Size = New Size(gbDenied.Width - (.Left * 2), .Height * 2)
        End With

        ' Denied applications button 1/2 - open from file
        With btnOpenFileD
            .ButtonText = ""
            gbDenied.Controls.Add(btnOpenFileD)
            .Parent = gbDenied
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 12
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            ' The open and save buttons sit in a row under the hint label, and the list view goes
            ' below them.
            .Location = New Point(lblDenied.Left + 3, lblDenied.Top + lblDenied.Height + 5)
        End With

        ' 2/2 save to file
        With btnSaveFileD
            .ButtonText = ""
            gbDenied.Controls.Add(btnSaveFileD)
            .Parent = gbDenied
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 11
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .Location = New Point(btnOpenFileD.Left + btnOpenFileD.Width, btnOpenFileD.Top)
        End With

        ' Denied apps
        lstDeniedApps.Location = New Point(lblDenied.Left, btnOpenFileD.Top + btnOpenFileD.Height + 3)
        lstDeniedApps.Width = gbDenied.Width - (lstDeniedApps.Left * 2)
        lstDeniedApps.ShowItemToolTips = True

        ' 2/3 Group box for allowed applications
        gbAllowed.Location = New Point(gbDenied.Left, gbDenied.Top + gbDenied.Height + 20)
        gbAllowed.Width = gbDenied.Width
        lblAllowed.Location = lblDenied.Location

        ' Info label for allowed
        With lblAllowed
            .Location = lblDenied.Location
            .AutoSize = False
            .Size = lblDenied.Size
        End With

        ' 1/2 open from file
        With btnOpenFileA
            .ButtonText = ""
            gbAllowed.Controls.Add(btnOpenFileA)
            .Parent = gbAllowed
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 12
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            ' The allowed group box reuses the positions of the denied one, so both boxes look the
            ' same.
            .Location = btnOpenFileD.Location
        End With

        ' 2/2 save to file
        With btnSaveFileA
            .ButtonText = ""
            gbAllowed.Controls.Add(btnSaveFileA)
            .Parent = gbAllowed
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 11
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .Location = btnSaveFileD.Location
        End With

        ' Allowed apps
        lstAllowedApps.Location = lstDeniedApps.Location
        lstAllowedApps.Width = lstDeniedApps.Width
        lstAllowedApps.ShowItemToolTips = True

        ' 2/2 Denied button
        With btnDeny
            .ButtonText = ""
            Me.Controls.Add(btnDeny)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(gbDenied.Left + gbDenied.Width + 10, gbDenied.Top + 10)
            ' Toggle behaviour lets Allow_Deny_ButtonMouseClick read ButtonState to tell whether
            ' the mode is being switched on or off.
            .ButtonClickBehavior = ButtonClickBehaveType.BtnBehave_Toggle
        End With

        ' 1/2 Allowed button
        With btnAllow
            .ButtonText = ""
            Me.Controls.Add(btnAllow)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(gbAllowed.Left + gbAllowed.Width + 10, gbAllowed.Top + 10)
            .ButtonClickBehavior = ButtonClickBehaveType.BtnBehave_Toggle
        End With

        ' Bottompanel
        With pnlBottom
            ' The bottom panel is placed below the allowed box and takes the caption panel's
            ' colour.
            .Location = New Point(0, gbAllowed.Top + gbAllowed.Height + 20)
            .BackColor = pnlCaption.BackColor
            .Height = 35
        End With

        ' 3/2 Close button
        With btnClose
            .ButtonText = ""
            pnlBottom.Controls.Add(btnClose)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            ' Centres the close button vertically in the 35 px panel; for a button 20 px high,
            ' (35-20)/2 = 7.5 and CInt rounds it to 8.
            .Location = New Point(btnDeny.Left, CInt((pnlBottom.Height - .Height) / 2))
        End With

        ' Set captions in selected language
        Me.CultureChanged()

        ' Form Size
        Me.Width = btnDeny.Left + btnDeny.Width + 30
        ' The form size follows from the right edge of btnDeny and the bottom of pnlBottom plus
        ' fixed margins for the window frame.
        Me.Height = pnlBottom.Top + pnlBottom.Height + 45
        ' The layout built above is the smallest size allowed; the form can only grow.
        Me.MinimumSize = Me.Size

        ' Resize panels
        Me.pnlCaption.Width = Me.Width
        ' The panels get the full form width so that their Left/Right anchors stretch them edge to
        ' edge when the form is resized.
        Me.pnlBottom.Width = Me.Width

        ' Status label
        lblStatus.Location = New Point(gbAllowed.Left, btnClose.Top + 3)
        Me.lblStatus.Text = ""

        ' Anchors
        pnlCaption.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        pnlBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        gbAllowed.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' The starting anchors match deny mode: the denied box takes extra height and the allowed
        ' box stays at the bottom. UpdateControlsByBlockMode switches them when allow mode is
        ' active.
        gbDenied.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lstAllowedApps.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lstDeniedApps.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnAllow.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnDeny.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddByHand.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnAddOpenApps.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        ' Update button states
        ResetBlockModeControls()
        ' Reset first so both lists start in the grey "inactive" look; the call below then
        ' highlights only the list that matches the target's stored mode.
        UpdateControlsByBlockMode()

        ' Request open applications from students, also request tree rebuild
        RequestOpenAppsFromStudents()

        ' Set last, so any SelectedIndexChanged raised while FillCombo ran during Load did
        ' nothing.
        m_bFormLoaded = True

    End Sub

    ''' <summary>
    ''' Stops the form from shrinking so far that either list view is less than 70 px high: the
    ''' height goes back to the last accepted value stored in nHeight.
    ''' </summary>
    Private Sub frmBlockApp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If lstAllowedApps.Height < 70 Then
            Me.Height = nHeight
        ElseIf lstDeniedApps.Height < 70 Then
            Me.Height = nHeight
        End If

        ' Remembers the accepted height as the limit for the next resize.
        nHeight = Me.Height
    End Sub

    ''' <summary>
    ''' The last form height accepted by frmBlockApp_Resize.
    ''' </summary>
    Dim nHeight As Integer

    ''' <summary>
    ''' Applies the texts through LOCAL.Text, with the English text as the fallback. Public so it
    ''' can be called again when the language changes.
    ''' </summary>
    Public Sub CultureChanged()

        Text = LOCAL.Text("BLAPP_CAPTION", "Block applications")
        lblCaption.Text = LOCAL.Text("BLAPP_INFO", "Prevent or allow students to use applications")
        lblTarget.Text = LOCAL.Text("BLAPP_TARGET", "Target:")
        ' The combo follows the label, whose width may change with the translated text, so it is
        ' moved each time the texts are set.
        cboTarget.Left = lblTarget.Left + lblTarget.Width + 5

        ' Denied
        gbDenied.Text = LOCAL.Text("BLAPP_GB_DENIED", "Denied applications")
        lblDenied.Text = LOCAL.Text("BLAPP_DENY_INFO", "Students are prevented to use checked applications")
        btnDeny.ButtonText = LOCAL.Text("BLAPP_BTN_PREVENT", "Prevent")
        btnDeny.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_PREVENT", "Prevent students to use checked applications")

        ' Allowed
        gbAllowed.Text = LOCAL.Text("BLAPP_GB_ALLOWED", "Allowed applications")
        lblAllowed.Text = LOCAL.Text("BLAPP_ALLOW_INFO", "Students are allowed to use ONLY checked applications")
        btnAllow.ButtonText = LOCAL.Text("BLAPP_BTN_ALLOW", "Allow")
        btnAllow.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_ALLOW", "Allow students to use checked applications")

        btnOpenFileA.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_LOADFILE", "Load application names from a file")
        btnOpenFileD.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_LOADFILE", "Load application names from a file")
        btnSaveFileA.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_SAVEFILE", "Save list contents to a file")
        btnSaveFileD.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_SAVEFILE", "Save list contents to a file")

        btnAddOpenApps.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_ADDOPEN_APPS", "Add all currently open applications in student computers to lists")
        btnAddByHand.ButtonToolTip = LOCAL.Text("BLAPP_TTIP_ADDTOLIST", "Add an application to lists...")

        btnClose.ButtonText = LOCAL.Text("BLAPP_BTN_CLOSE", "Close")
    End Sub

    ''' <summary>
    ''' Rebuilds the target list first, because sessions and users may have changed while the window
    ''' was closed, then loads the stored deny and allow lists of oTarget and checks their items.
    ''' </summary>
    Public Sub UpdateTarget(ByVal oTarget As Object)

        ' Refill targets combo box, targets may be changed since last time window was closed
        FillCombo()

        ' Update lists from STM
        UpdateAppListsWithBlockedApps(oTarget)
    End Sub

    ''' <summary>
    ''' Maps the combo selection back to its target object: TargetObjects is keyed by the combo
    ''' index as a string. Returns Nothing when there is no selection (index -1) or no entry for
    ''' that index.
    ''' </summary>
    Private Function GetCurrentTarget() As Object

        Dim oTarget As Object = Nothing

        ' Example: with two sessions and one accepted user the keys are "0" (classroom), "1", "2"
        ' (sessions) and "3" (user), matching combo indexes 0 to 3.
        If TargetObjects.ContainsKey(Me.cboTarget.SelectedIndex.ToString()) Then
            oTarget = TargetObjects.Item(Me.cboTarget.SelectedIndex.ToString())
        End If

        Return oTarget
    End Function

    ''' <summary>
    ''' Asks the target for its stored deny list (True) and allow list (False), adds any names not
    ''' yet shown, and checks every stored name. Names already in a list are not removed, and items
    ''' that are not stored are not unchecked here.
    ''' </summary>
    Private Sub UpdateAppListsWithBlockedApps(ByVal oTarget As Object)

        Dim deniedList As New SortedList
        Dim allowedList As New SortedList
        Dim index As Integer

        ' Get the lists
        If MySTM.Classroom.Equals(oTarget) Then
            ' The classroom stands for "All students"; its lists come from MySTM itself instead of
            ' from a session or user object.
            deniedList = MySTM.GetBlockedApps(True)
            allowedList = MySTM.GetBlockedApps(False)
        ElseIf oTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
            Dim ses As clsSession = DirectCast(oTarget, clsSession)
            deniedList = ses.GetBlockedApps(True)
            allowedList = ses.GetBlockedApps(False)
        ElseIf oTarget.GetType() Is MYWORKSTATION.GetType() Then
            Dim user As clsUser = DirectCast(oTarget, clsUser)
            deniedList = user.GetBlockedApps(True)
            allowedList = user.GetBlockedApps(False)
        Else
            ' For an unknown target both lists stay empty, so the loops below change nothing.
            APPLOG.WriteLine("Unknown target. Blocked apps list not updated")
        End If

        ' Turn off lists updates
        m_bUpdatingAppList = True

        ' Add denied apps to list and mark them as blocked
        For index = 0 To deniedList.Count - 1
            AddItemToList(Me.lstDeniedApps, CStr(deniedList.GetByIndex(index)), "")
            ' AddItemToList clears the flag on its way out, so it is raised again here; otherwise
            ' checking the item would raise ItemChecked and send the list straight back to STM.
            m_bUpdatingAppList = True
            AddCheckMarkToApp(Me.lstDeniedApps, CStr(deniedList.GetByIndex(index)))
        Next

        ' Add allowed apps to list and mark them as blocked
        For index = 0 To allowedList.Count - 1
            AddItemToList(Me.lstAllowedApps, CStr(allowedList.GetByIndex(index)), "")
            m_bUpdatingAppList = True
            AddCheckMarkToApp(Me.lstAllowedApps, CStr(allowedList.GetByIndex(index)))
        Next

        ' Turn on list updates
        m_bUpdatingAppList = False

    End Sub

    ''' <summary>
    ''' Puts both hint labels and list views into the inactive look (grey text, light background).
    ''' It does not change the anchors or the button states.
    ''' </summary>
    Private Sub ResetBlockModeControls()

        Me.lblDenied.Enabled = True
        Me.lblDenied.ForeColor = Color.Gray
        Me.lstDeniedApps.BackColor = SystemColors.ControlLight

        Me.lblAllowed.Enabled = True
        Me.lblAllowed.ForeColor = Color.Gray
        Me.lstAllowedApps.BackColor = SystemColors.ControlLight

    End Sub

    ' Change status or button by the target block mode
    Private Sub UpdateControlsByBlockMode()

        ' Reads the stored mode of the selected target from STM and shows it; nothing happens when
        ' no target is selected.
        Dim iMode As Integer
        Dim clsProperty As String
        Dim oTarget As Object

        ' Get selected target
        oTarget = GetCurrentTarget()

        ' The property name is the Programs path, the STM separator and the app-mode property, the
        ' same key that UpdateBlockModeToSTM writes.
        If oTarget Is Nothing = False Then

            ' Get blockmode from STM
            clsProperty = STM.Names.Workstation.Programs._Path + STM.Names._Separator + RROBJ_WKSCTRL_PROP_APP_MAN_MODE

            ' If the target matches none of the three cases, iMode stays 0 and is passed on as it
            ' is.
            If MySTM.Classroom.Equals(oTarget) Then
                iMode = CInt(MySTM.GetClassroomProperty(clsProperty))
            ElseIf oTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
                iMode = CInt(DirectCast(oTarget, clsSession).GetSTMProperty(clsProperty))
            ElseIf oTarget.GetType() Is MYWORKSTATION.GetType() Then
                iMode = CInt(DirectCast(oTarget, clsUser).GetSTMProperty(clsProperty))
            End If

            ' Update sttes, emphasize lists if needed
            UpdateControlsByBlockMode(iMode)
        End If
    End Sub

    ''' <summary>
    ''' Shows one block mode: default leaves both buttons normal, deny or allow highlights that
    ''' button and that list, and any other value only resets the look. The anchors give the active
    ''' list the extra height when the form is resized.
    ''' </summary>
    Private Sub UpdateControlsByBlockMode(ByVal iMode As Integer)

        ' Reset controls to "Normal" state
        ResetBlockModeControls()

        ' The anchor changes stay in place after a switch back to default, so the layout keeps the
        ' last active list's anchoring.
        Select Case iMode
            Case RROBJ_WKS_APP_MODE_DEFAULT
                btnDeny.ButtonState = ButtonStateType.BtnState_Normal
                btnAllow.ButtonState = ButtonStateType.BtnState_Normal

            Case RROBJ_WKS_APP_MODE_DENY
                btnDeny.ButtonState = ButtonStateType.BtnState_Hilighted
                btnAllow.ButtonState = ButtonStateType.BtnState_Normal
                Me.lblDenied.ForeColor = Color.Blue
                Me.lstDeniedApps.BackColor = SystemColors.Info
                ' Adjust layout
                Me.gbAllowed.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                ' In deny mode the denied box is anchored top and bottom and grows with the form;
                ' the allowed box only follows the bottom edge.
                Me.gbDenied.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                Me.btnAllow.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

            Case RROBJ_WKS_APP_MODE_ALLOW
                btnAllow.ButtonState = ButtonStateType.BtnState_Hilighted
                btnDeny.ButtonState = ButtonStateType.BtnState_Normal
                Me.lblAllowed.ForeColor = Color.Blue
                Me.lstAllowedApps.BackColor = SystemColors.Info
                ' Adjust layout
                Me.gbAllowed.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                Me.gbDenied.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                Me.btnAllow.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        End Select
    End Sub

    ''' <summary>
    ''' Writes the block mode to the selected target under the same property key that
    ''' UpdateControlsByBlockMode reads. The classroom goes through SetClassroomProperty, sessions
    ''' and users through their own SetSTMProperty, each with a log line.
    ''' </summary>
    Private Sub UpdateBlockModeToSTM(ByVal iMode As Integer)
        Dim sProperty As String
        Dim oTarget As Object

        ' The key is built the same way as in UpdateControlsByBlockMode, so the value written here
        ' is what is read back when a target is selected.
        sProperty = STM.Names.Workstation.Programs._Path + STM.Names._Separator + RROBJ_WKSCTRL_PROP_APP_MAN_MODE
        oTarget = GetCurrentTarget()

        ' The classroom call passes True for both flags, while the session and user calls pass
        ' False as the last one.
        If MySTM.Classroom.Equals(oTarget) Then
            APPLOG.WriteLine("<- BlockApps all             Mode: " + iMode.ToString)
            MySTM.SetClassroomProperty(sProperty, iMode, True, True)
        ElseIf oTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
            Dim ses As clsSession = DirectCast(oTarget, clsSession)
            APPLOG.WriteLine("<- BlockApps session         ID: " + ses.ID.ToString + "  Mode: " + iMode.ToString)
            ses.SetSTMProperty(sProperty, iMode, True, False)
        ElseIf oTarget.GetType() Is MYWORKSTATION.GetType() Then
            Dim user As clsUser = DirectCast(oTarget, clsUser)
            APPLOG.WriteLine("<- BlockApps user            ID: " + user.ID.ToString + "  Mode: " + iMode.ToString)
            user.SetSTMProperty(sProperty, iMode, True, False)
        End If

    End Sub

    ' Add open application to both lists
    Public Sub ApplicationInfoReceived(ByVal AppList As System.Collections.SortedList)

        ' AppList maps each application name (key) to a caption (value); each entry goes into both
        ' lists, unchecked.
        Dim index As Integer

        ' Add items to listbox
        For index = 0 To AppList.Count - 1
            ' Keys are names such as "notepad"; the caption becomes the second line of the
            ' tooltip.
            Dim sAppName As String = CStr(AppList.GetKey(index))

            ' Adds ".exe" when missing, with a case-insensitive test: "notepad" becomes
            ' "notepad.exe", while "CALC.EXE" is kept as it is.
            If (sAppName.ToUpperInvariant.EndsWith(".exe".ToUpperInvariant, System.StringComparison.InvariantCulture) = False) Then
                sAppName = sAppName + ".exe"
            End If

            ' AddItemToList skips duplicates and the excluded names, so entries already shown keep
            ' their old tooltip and check state.
            Dim sAppCaption As String = CStr(AppList.GetByIndex(index))
            AddItemToList(Me.lstAllowedApps, sAppName, sAppCaption)
            AddItemToList(Me.lstDeniedApps, sAppName, sAppCaption)
        Next

    End Sub

    ''' <summary>
    ''' Unchecks every item in both lists under the update flag, so no ItemChecked change reaches
    ''' STM. The items stay in the lists.
    ''' </summary>
    Private Sub ClearCheckmarksFromListItems()
        Dim listitem As New System.Windows.Forms.ListViewItem

        ' Turn off firing of "ItemChecked" events
        m_bUpdatingAppList = True

        ' Allowed list
        For Each listitem In lstAllowedApps.Items
            ' Only the check state changes; the list contents stay for the next target.
            listitem.Checked = False
        Next

        ' Denied list
        For Each listitem In lstDeniedApps.Items
            listitem.Checked = False
        Next

        ' Turn on firing of events
        m_bUpdatingAppList = False
    End Sub

    ''' <summary>
    ''' Checks the first item whose text equals the trimmed name; nothing happens for a Nothing
    ''' list, a blank name or a name not in the list.
    ''' </summary>
    Private Sub AddCheckMarkToApp(ByVal AppList As System.Windows.Forms.ListView, ByVal sAppName As String)
        Dim listitem As New ListViewItem
        Dim index As Integer

        ' Validate the list
        If AppList Is Nothing Then Exit Sub
        If sAppName Is Nothing Then Exit Sub

        ' A name that is only whitespace is treated as empty.
        If sAppName.Trim.Length = 0 Then Exit Sub

        ' Trim app name
        sAppName = sAppName.Trim

        ' Let's check if the item already exists on the list
        For index = 0 To AppList.Items.Count - 1
            ' This test is case-sensitive, so "Notepad.exe" does not check an item shown as
            ' "notepad.exe".
            If AppList.Items(index).Text.Equals(sAppName, System.StringComparison.InvariantCulture) Then

                'Add a checkmark to the item
                AppList.Items(index).Checked = True

                ' Item found, exit sub
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one trimmed name as an unchecked item whose tooltip is the name plus the caption on a
    ''' second line. sAppCaption must not be Nothing, because its Length is read; every caller
    ''' passes "" or a caption.
    ''' </summary>
    Private Sub AddItemToList(ByVal AppList As System.Windows.Forms.ListView, ByVal sAppName As String, ByVal sAppCaption As String)

        Dim listitem As New ListViewItem
        Dim index As Integer

        ' Validate the list
        If AppList Is Nothing Then Exit Sub
        If sAppName Is Nothing Then Exit Sub

        ' Blank or whitespace-only names are ignored, which also covers an empty InputBox result.
        If sAppName.Trim.Length = 0 Then Exit Sub

        ' Trim app name  
        sAppName = sAppName.Trim

        ' Do not add Student.exe, Student must belong to allowed list
        If sAppName.ToUpperInvariant.Equals("Student.exe".ToUpperInvariant, System.StringComparison.InvariantCulture) Then
            Exit Sub
        End If

        ' Do not add Student without extension either
        If sAppName.ToUpperInvariant.Equals("Student".ToUpperInvariant, System.StringComparison.InvariantCulture) Then
            Exit Sub
        End If

        ' Do not add TutorPlayers messenger
        If sAppName.ToUpperInvariant.Equals(BRAND.DEFAULT_TUTORPLAYER.ToUpperInvariant, System.StringComparison.InvariantCulture) Then
            Exit Sub
        End If

        ' Do not add TutorPlayer without extension either
        If sAppName.ToUpperInvariant.Equals("TutorPlayer".ToUpperInvariant, System.StringComparison.InvariantCulture) Then
            Exit Sub
        End If

        ' Let's check if the item already exists on the list
        For index = 0 To AppList.Items.Count - 1
            If AppList.Items(index).Text.ToUpperInvariant.Equals(sAppName.ToUpperInvariant, System.StringComparison.InvariantCulture) Then

                ' Item found, exit sub
                Exit Sub
            End If
        Next

        ' Raised while the item is added so the list change is not sent to STM. The early exits
        ' above leave the flag as the caller set it.
        Me.m_bUpdatingAppList = True

        ' Add next open application name to allowed apps list
        listitem.Text = sAppName
        ' Example: name "word.exe" with caption "Document1" gives the tooltip "word.exe", a new
        ' line, then "Document1"; with an empty caption it is just the name.
        If sAppCaption.Length > 0 Then
            sAppCaption = vbNewLine & sAppCaption
        End If

        ' The tooltip is only shown because Load set ShowItemToolTips on both list views.
        listitem.ToolTipText = sAppName + sAppCaption
        AppList.Items.Add(listitem)
        AppList.Refresh()

        Me.m_bUpdatingAppList = False
    End Sub

    ''' <summary>
    ''' Sends the checked names of one list view to the selected target as one string, using the
    ''' allow-list or deny-list property chosen by which list it is. Unchecked items are not sent.
    ''' </summary>
    Private Sub UpdateAppListToSTM(ByVal AppList As System.Windows.Forms.ListView)
        Dim oTarget As Object
        Dim item As System.Windows.Forms.ListViewItem
        Dim names As New System.Text.StringBuilder
        Dim sProperty As String = ""
        Dim sNameList As String

        ' Validate the list
        If AppList Is Nothing Then Exit Sub

        ' Get selected target
        oTarget = GetCurrentTarget()

        ' Select property by list type
        If AppList Is Me.lstAllowedApps Then
            ' Any other ListView leaves sProperty empty.
            sProperty = STM.Names.Workstation.Programs._Path + STM.Names._Separator + RROBJ_WKSCTRL_PROP_ALLOW_APP_LIST
        End If

        If AppList Is Me.lstDeniedApps Then
            sProperty = STM.Names.Workstation.Programs._Path + STM.Names._Separator + RROBJ_WKSCTRL_PROP_DENY_APP_LIST
        End If

        ' Combine checked list items to one string
        If Not AppList.CheckedItems Is Nothing Then
            ' Names are joined with '|': checked "a.exe" and "b.exe" give "a.exe|b.exe".
            For Each item In AppList.CheckedItems
                names.Append(item.Text)
                names.Append("|"c)
            Next
        End If

        ' Remove last separator
        If names.Length > 0 Then
            ' Drops the trailing '|'. With nothing checked the string is empty, and the empty list
            ' is still sent, which clears the target's list.
            names.Remove(names.Length - 1, 1)
        End If

        ' Update the list and app control mode to STM
        sNameList = names.ToString

        ' The classroom target passes True for both flags, while sessions and users pass False as
        ' the last one, the same pattern as UpdateBlockModeToSTM.
        If MySTM.Classroom.Equals(oTarget) Then
            APPLOG.WriteLine("<- BlockAppsList all         List: " + sNameList)
            MySTM.SetClassroomProperty(sProperty, sNameList, True, True)
        ElseIf oTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
            Dim ses As clsSession = DirectCast(oTarget, clsSession)
            APPLOG.WriteLine("<- BlockAppsList session     ID: " + ses.ID.ToString + "  List: " + sNameList)
            ses.SetSTMProperty(sProperty, sNameList, True, False)
        ElseIf oTarget.GetType() Is MYWORKSTATION.GetType() Then
            Dim user As clsUser = DirectCast(oTarget, clsUser)
            APPLOG.WriteLine("<- BlockAppsList user        ID: " + user.ID.ToString + "  List: " + sNameList)
            user.SetSTMProperty(sProperty, sNameList, True, False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the combo and TargetObjects together, so that combo index n and key n.ToString
    ''' always point to the same target. The entries are "All students", then every session, then
    ''' accepted users only. It then selects the entry that matches APPMODEL.BlockAppTarget, or "All
    ''' students" if none matches.
    ''' </summary>
    Private Sub FillCombo()

        Dim objISession As clsSession
        Dim objIUser As clsUser
        Dim nSelectedTargetComboIndex As Integer = -1
        Dim nIndex As Integer
        Dim sComboSelStudentID As String = "0"

        ' Clear the lists
        cboTarget.Items.Clear()
        ' Index 0 is always "All students", paired with MySTM.Classroom under key "0" (nIndex is
        ' still 0 here).
        cboTarget.Items.Add(LOCAL.Text("BLAPP_CBO_ALL", "All students"))

        ' Cleared at the same time as the combo, so no key from an earlier fill is left behind.
        TargetObjects.Clear()

        ' Add the classroom to objects list
        TargetObjects.Add(nIndex.ToString, MySTM.Classroom)

        'If no target is selected before, show all students
        If MySTM.Classroom.Equals(APPMODEL.BlockAppTarget) Then
            ' The classroom target selects index 0, the only item added so far.
            nSelectedTargetComboIndex = cboTarget.Items.Count - 1
        End If

        ' Get student ID, target is session or workstation
        If APPMODEL.BlockAppTarget.GetType Is APPMODEL.ActiveSession.GetType() Then
            ' For a session or user target, its ID is kept as a string so it can be matched while
            ' the combo is being filled; the default "0" is used when the target is the classroom.
            objISession = DirectCast(APPMODEL.BlockAppTarget, clsSession)
            sComboSelStudentID = objISession.ID()
        End If

        If APPMODEL.BlockAppTarget.GetType Is MYWORKSTATION.GetType() Then
            objIUser = DirectCast(APPMODEL.BlockAppTarget, clsUser)
            sComboSelStudentID = objIUser.ID().ToString()
        End If

        ' Add open sessions first to the list
        For Each objISession In APPMODEL.Sessions.Values
            ' nIndex and the combo item count rise together, so every key equals the index of the
            ' combo item added next to it.
            nIndex += 1
            cboTarget.Items.Add(LOCAL.Text("BLAPP_CBO_SES", "Session") & " " & objISession.Label)
            TargetObjects.Add(nIndex.ToString, objISession)

            If (nSelectedTargetComboIndex = -1) Then
                If objISession.ID.Equals(sComboSelStudentID) = True Then
                    nSelectedTargetComboIndex = cboTarget.Items.Count - 1
                End If
            End If
        Next

        ' Accepted users
        For Each objIUser In APPMODEL.UsersList.Values

            ' Users who are not accepted get no combo item and no key, so indexes stay contiguous.
            If objIUser.Accepted = False Then

                ' Add only accepted users to the list
            Else
                nIndex += 1
                cboTarget.Items.Add(objIUser.Name)
                TargetObjects.Add(nIndex.ToString, objIUser)
                If (nSelectedTargetComboIndex = -1) Then
                    If objIUser.ID.ToString().Equals(sComboSelStudentID) Then
                        nSelectedTargetComboIndex = cboTarget.Items.Count - 1
                    End If
                End If
            End If
        Next

        ' If no entry matches, "All students" is selected. Setting SelectedIndex can raise
        ' SelectedIndexChanged, which reloads the lists only once m_bFormLoaded is True.
        If nSelectedTargetComboIndex = -1 Then
            Me.cboTarget.SelectedIndex = 0
        Else
            Me.cboTarget.SelectedIndex = nSelectedTargetComboIndex
        End If


    End Sub

    ''' <summary>
    ''' Shows a message in the status label, in red when bHilight is True, otherwise in the brand
    ''' line colour. When bClearAutomaticly is True and the text is not empty, tmrStatus clears it
    ''' on its next tick.
    ''' </summary>
    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)

        ' Stopping the timer first restarts its interval for the new message, so a tick pending
        ' from an older message does not wipe this one early.
        tmrStatus.Enabled = False

        lblStatus.Text = sText
        If bHilight Then
            lblStatus.ForeColor = Color.Red
        Else
            lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If

        ' Empty text never starts the timer.
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly Then
                tmrStatus.Enabled = True
            End If
        End If

        lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Asks STM for the applications running on the selected target's computers and shows "adding"
    ''' in the status line. This method does not fill the lists itself; ApplicationInfoReceived
    ''' merges a name/caption list into both of them.
    ''' </summary>
    Private Sub RequestOpenAppsFromStudents()

        Dim oTarget As Object
        Dim stmObject As STM.Objects.IItem = Nothing

        ' Get selected target
        oTarget = GetCurrentTarget()

        ' Add infotext to status bar
        Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_ADDING_APS", "Adding open applications to lists..."), False, True)

        ' Get currently open applications from STM
        If MySTM.Classroom.Equals(oTarget) Then
            APPLOG.WriteLine("<- GetOpenApplications all ")
            ' For "All students" the classroom object itself is the STM item; a session or user
            ' hands over its own STM object. An unknown target leaves stmObject as Nothing.
            stmObject = DirectCast(oTarget, STM.Objects.IItem)
        ElseIf oTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
            Dim ses As clsSession = DirectCast(oTarget, clsSession)
            APPLOG.WriteLine("<- GetOpenApplications ses   ID: " + ses.ID.ToString)
            stmObject = ses.STMSession
        ElseIf oTarget.GetType() Is MYWORKSTATION.GetType() Then
            Dim user As clsUser = DirectCast(oTarget, clsUser)
            APPLOG.WriteLine("<- GetOpenApplications user  ID: " + user.ID.ToString)
            stmObject = user.STMUser
        End If

        ' Ask workstation's current running apps
        MySTM.Statemanager.WorkstationOperations.GetOpenApplications(MySTM.Classroom, stmObject)
    End Sub

    ''' <summary>
    ''' Asks for a file name and writes every item of the list, checked or not, as a "name;1" or
    ''' "name;0" line, the format that AddAppsFromFile reads. Returns True on success. On Cancel it
    ''' sets bCanceled and returns False; on a write error it logs, shows a warning and returns
    ''' False with bCanceled left unchanged.
    ''' </summary>
    Private Function SaveListContents(ByVal l As System.Windows.Forms.ListView, ByRef bCanceled As Boolean) As Boolean

        Dim oDlgSave As New SaveFileDialog
        Dim sErrorString As String = ""

        ' Save the applist to file
        oDlgSave.InitialDirectory = APPMODEL.TutorPreference.AppListFileFolder
        ' Offers the file name used by the last save in this form instance.
        oDlgSave.FileName = m_sCurrentAppListFileName
        oDlgSave.Title = LOCAL.Text("BLAPP_DLG_SAVE_APP", "Save list contents to a file")
        oDlgSave.AddExtension = True
        oDlgSave.DefaultExt = BRAND.EXTENSION_APPLIST
        oDlgSave.Filter = LOCAL.Text("BLAPP_DLG_APPLIST", "Application list") + " (*.APL)|*.APL"

        ' The name is not stored after a cancel, so the next dialog offers the previous one again.
        If oDlgSave.ShowDialog = DialogResult.Cancel Then
            bCanceled = True
            Return False
        End If

        'Save the current filename for other load and save actions during this session
        m_sCurrentAppListFileName = oDlgSave.FileName

        ' Build the file contents, one "name;checked" line per item
        Dim item As ListViewItem
        Dim sContent As New StringBuilder

        ' Example: a checked "notepad.exe" and an unchecked "calc.exe" give "notepad.exe;1" and
        ' "calc.exe;0", each followed by a new line.
        For Each item In l.Items
            sContent.Append(item.Text)
            sContent.Append(";")

            Dim bChecked As Boolean = item.Checked

            If bChecked = True Then
                sContent.Append("1")
            Else
                sContent.Append("0")
            End If

            sContent.Append(vbNewLine)
        Next

        ' The content is built in full before the file is opened, so a failure writes nothing
        ' partial from this list beyond what StreamWriter has already flushed.
        Try
            ' Create or overwrite the file
            Dim oSaveFile As New StreamWriter(oDlgSave.FileName)

            ' Write the list contents
            oSaveFile.Write(sContent)
            oSaveFile.Close()

            APPLOG.WriteLine("BlockApps list saved       File: " + oDlgSave.FileName)

            Return True

        Catch ex As ObjectDisposedException
            sErrorString = ex.Message

        Catch ex As NotSupportedException
            sErrorString = ex.Message

        Catch ex As IOException
            sErrorString = ex.Message

        Catch ex As UnauthorizedAccessException
            sErrorString = ex.Message
        End Try

        ' Saving failed, log and notify the operator
        APPLOG.WriteLine("Saving BlockApps file failed. File: " + oDlgSave.FileName + "  EXCEPTION: " + sErrorString)

        ' Only the four exception types caught above reach this warning; any other exception
        ' leaves the method.
        MessageBox.Show(LOCAL.Text("ACT_WEB_ERR_SAVE", "Saving the list to a file failed.") + vbNewLine + LOCAL.Text("ACT_WEB_ERR_FILE", "File: ") + " " + oDlgSave.FileName _
                      + vbNewLine + vbNewLine + sErrorString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                        MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption())

        Return False

    End Function

    ''' <summary>
    ''' Reads an ".APL" file line by line, adds each name and checks it when its second field is
    ''' "1", then sends the list's checked names to STM. Returns True on success; on Cancel it
    ''' returns False quietly, and on a caught read error it logs, warns and falls through to return
    ''' the default False.
    ''' </summary>
    Private Function AddAppsFromFile(ByVal AppList As System.Windows.Forms.ListView) As Boolean

        Dim oDlgOpen As New OpenFileDialog
        ' Static keeps the last opened name between calls on this form instance, separate from the
        ' name used by SaveListContents.
        Static s_sFileName As String = ""
        Dim sErrorString As String = ""
        Dim oFile As System.IO.StreamReader
        Dim sEntry As String
        Dim sItems() As String

        ' Open file dialog
        oDlgOpen.InitialDirectory = APPMODEL.TutorPreference.AppListFileFolder
        oDlgOpen.FileName = s_sFileName
        oDlgOpen.Title = LOCAL.Text("BLAPP_DLG_ADDFROMFILE", "Add applications from a file")
        oDlgOpen.AddExtension = True
        oDlgOpen.DefaultExt = BRAND.EXTENSION_APPLIST
        oDlgOpen.Filter = LOCAL.Text("BLAPP_DLG_APPLIST", "Application list") + " (*.APL)|*.APL"

        Dim dlgResult As DialogResult = oDlgOpen.ShowDialog()

        ' Save the current filename for other load and save actions during this session
        s_sFileName = oDlgOpen.FileName

        ' s_sFileName is updated before this test, so even a cancelled dialog changes the name
        ' offered next time.
        If dlgResult = DialogResult.Cancel Then
            Return False
        End If

        Try

            ' Open the file to read from.
            oFile = New StreamReader(s_sFileName)

            ' ReadLine returns Nothing at the end of the file, which ends the loop; empty lines
            ' give one empty field, which AddItemToList ignores.
            Do
                sEntry = oFile.ReadLine()
                If Not sEntry Is Nothing Then
                    ' Example: "notepad.exe;1" is added and checked, "calc.exe;0" is added
                    ' unchecked, and "word.exe" with no second field is added unchecked.
                    sItems = sEntry.Split(";")

                    If sItems.Length > 0 Then
                        AddItemToList(AppList, sItems(0), "")
                        ' The flag is not raised here, so each check can raise ItemChecked and
                        ' send the list at once; the call after the loop sends the final state
                        ' once more.
                        If sItems.Length > 1 AndAlso sItems(1).Equals("1", System.StringComparison.InvariantCulture) Then
                            AddCheckMarkToApp(AppList, sItems(0))
                        End If
                    End If
                End If
            Loop Until sEntry Is Nothing

            ' The reader is closed only on the success path.
            oFile.Close()

            ' Add items to listbox
            UpdateAppListToSTM(AppList)
            Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_ADDEDFROMFILE", "Applications added from file"), False, True)

            Return True

        Catch exmvalue As ArgumentException
            sErrorString = exmvalue.Message
        Catch exmvalue As FileNotFoundException
            sErrorString = exmvalue.Message
        Catch exmvalue As DirectoryNotFoundException
            sErrorString = exmvalue.Message
        Catch exmvalue As NotSupportedException
            sErrorString = exmvalue.Message
        Catch exmvalue As OutOfMemoryException
            sErrorString = exmvalue.Message
        Catch exmvalue As IOException
            sErrorString = exmvalue.Message
        Catch exmvalue As UnauthorizedAccessException
            sErrorString = exmvalue.Message
        End Try

        APPLOG.WriteLine("Opening BlockApp file failed. File: " + s_sFileName + "  EXCEPTION: " + sErrorString)

        ' Notify the operator
        MessageBox.Show(LOCAL.Text("ACT_WEB_ERR_OPEN", "Opening a file failed.") + vbNewLine + LOCAL.Text("ACT_WEB_ERR_FILE", "File: ") + " " + s_sFileName _
                + vbNewLine + vbNewLine + sErrorString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption())

        ' The status line repeats the failure in red after the message box.
        Me.WriteStatus(LOCAL.Text("ACT_WEB_ERR_OPEN", "Opening a file failed."), True, True)
    End Function

    ''' <summary>
    ''' Returns False, after showing a message with the matching names, when any checked deny-list
    ''' name is among the programs STM lists under the Programs path for the selected target.
    ''' Returns True when nothing matches or when no state list is found.
    ''' </summary>
    Private Function VerifyLaunchedApps() As Boolean

        Dim slCurrentApps As IStateList = Nothing
        Dim sCurrentApp As String
        Dim sMessage As String = ""
        Dim index As Integer
        Dim item As ListViewItem
        Dim oTarget As Object

        oTarget = Me.GetCurrentTarget()

        ' Get the list of currently launched apps to selected target
        If MySTM.Classroom.Equals(oTarget) Then
            ' The Programs state list is read from the STM object that owns the target: the
            ' classroom, the session's STMSession or the user's STMUser.
            slCurrentApps = DirectCast(MySTM.Classroom, IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        ElseIf oTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
            slCurrentApps = DirectCast(DirectCast(oTarget, clsSession).STMSession, IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        ElseIf oTarget.GetType() Is MYWORKSTATION.GetType() Then
            slCurrentApps = DirectCast(DirectCast(oTarget, clsUser).STMUser, IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        End If

        ' Compare every app in current apps list (computer is launching) to checked deny-list items
        If Not slCurrentApps Is Nothing Then
            ' Each state entry's Type, as a string, is the program name compared with the deny
            ' list.
            For index = 0 To slCurrentApps.Count - 1
                sCurrentApp = CStr(slCurrentApps.GetStateListInterface(index).Type)

                If Not Me.lstDeniedApps.CheckedItems Is Nothing Then
                    For Each item In Me.lstDeniedApps.CheckedItems
                        ' Case-insensitive match, so "NOTEPAD.EXE" running matches a checked
                        ' "notepad.exe"; each match adds one line to the message.
                        If sCurrentApp.ToLowerInvariant.Equals(item.Text.ToLowerInvariant()) Then

                            sMessage = sMessage + sCurrentApp + ControlChars.NewLine
                        End If
                    Next
                End If
            Next
        End If

        ' Launched application blocking prohibited
        If sMessage.Length > 0 Then
            ' Shown once, listing every match, after both loops have run.
            MessageBox.Show(LOCAL.Text("BLAPP_DLG_LAUNCHED_APP", "This application is currently launched to students. Please close it from 'Program launch' - window first.") + ControlChars.NewLine + ControlChars.NewLine + sMessage, _
                            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Handles both toggle buttons and works out the resulting mode from their states. Deny needs
    ''' at least one checked deny-list item and no denied program still running; if a check fails,
    ''' deny is switched off and nothing is sent. A button that is switched on turns the other one
    ''' off, and when both end up normal the mode is default.
    ''' </summary>
    Private Sub Allow_Deny_ButtonMouseClick(ByVal sender As Object) Handles btnDeny.ButtonMouseClick, btnAllow.ButtonMouseClick

        Dim nMode As Integer

        If sender Is btnDeny Then
            ' A highlighted state after the click means deny is being switched on.
            If btnDeny.ButtonState = ButtonStateType.BtnState_Hilighted Then

                ' Do not allow to launch applications on the list
                If lstDeniedApps.CheckedItems.Count = 0 Then
                    Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_NOAPPS", "No checked applications!"), False, True)
                    btnDeny.ButtonState = ButtonStateType.BtnState_Normal
                    Exit Sub
                End If

                ' Set before the running-apps check; if that check fails, the method exits and
                ' nMode is not used.
                nMode = RROBJ_WKS_APP_MODE_DENY

                ' Denying a program that is already running on student computers is refused until
                ' it has been closed.
                If VerifyLaunchedApps() = False Then
                    btnDeny.ButtonState = ButtonStateType.BtnState_Normal
                    Exit Sub
                End If

                ' State is 'Application deny', make other state 'Normal'
                btnAllow.ButtonState = ButtonStateType.BtnState_Normal

            End If
        End If

        ' Allow mode has no checks: it can be switched on even with an empty checked list.
        If sender Is btnAllow Then
            If btnAllow.ButtonState = ButtonStateType.BtnState_Hilighted Then

                ' State is 'Application allow', make other state 'Normal'
                btnDeny.ButtonState = ButtonStateType.BtnState_Normal

                nMode = RROBJ_WKS_APP_MODE_ALLOW
            End If
        End If

        ' Neither mode button is hilighted, User can do anything
        If btnDeny.ButtonState = ButtonStateType.BtnState_Normal AndAlso btnAllow.ButtonState = ButtonStateType.BtnState_Normal Then
            ' Example: clicking a highlighted Deny turns it off; Allow is already normal, so the
            ' mode becomes default and both lists go back to the inactive look.
            nMode = RROBJ_WKS_APP_MODE_DEFAULT
        End If

        ' Update controls in window
        Me.UpdateControlsByBlockMode(nMode)

        ' Update state to STM
        Me.UpdateBlockModeToSTM(nMode)

        Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_MODE_CHANGED", "Application blocking mode changed"), False, True)

    End Sub

    ''' <summary>
    ''' Closes the form; the lists and the target are not saved anywhere here.
    ''' </summary>
    Private Sub btnClose_ButtonMouseClick(ByVal sender As Object) Handles btnClose.ButtonMouseClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared by both save buttons: the sender picks the list, an empty list only shows a status
    ''' message, and the result of SaveListContents is shown as saved, cancelled or failed (in red).
    ''' </summary>
    Private Sub btnSaveFileA_ButtonMouseClick(ByVal sender As Object) Handles btnSaveFileD.ButtonMouseClick, btnSaveFileA.ButtonMouseClick
        Dim appList As New ListView
        Dim bSaved As Boolean
        Dim bCanceled As Boolean
        Dim button As CmdButton.CmdButton = CType(sender, CmdButton.CmdButton)

        If button Is Me.btnSaveFileA Then
            appList = Me.lstAllowedApps
        End If
        If button Is Me.btnSaveFileD Then
            appList = Me.lstDeniedApps
        End If

        ' Counts all items, not only checked ones, because SaveListContents writes them all.
        If appList.Items.Count = 0 Then
            Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_NOAPPSTOSAVE", "No applications to save"), False, True)
            Exit Sub
        End If

        ' bCanceled starts False and is set only by the dialog's Cancel, which tells a cancel
        ' apart from a write error.
        bSaved = SaveListContents(appList, bCanceled)

        If bSaved Then
            Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_LISTSAVED", "List saved to a file"), False, True)
        Else
            If bCanceled Then
                Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_SAVING_CANCELED", "Saving list to a file canceled"), False, True)
            Else
                Me.WriteStatus(LOCAL.Text("BLAPP_STATUS_SAVING_FAILED", "Saving list to a file failed"), True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by both open buttons; the sender decides which list the file's names are added to.
    ''' </summary>
    Private Sub btnOpenFileD_ButtonMouseClick(ByVal sender As Object) Handles btnOpenFileD.ButtonMouseClick, btnOpenFileA.ButtonMouseClick
        Dim button As CmdButton.CmdButton = CType(sender, CmdButton.CmdButton)

        If button Is Me.btnOpenFileA Then
            AddAppsFromFile(Me.lstAllowedApps)
        End If
        If button Is Me.btnOpenFileD Then
            AddAppsFromFile(Me.lstDeniedApps)
        End If

    End Sub

    ''' <summary>
    ''' Asks the students for their running applications again, with the target now selected.
    ''' </summary>
    Private Sub btnAddOpenAppsA_ButtonMouseClick(ByVal sender As Object) Handles btnAddOpenApps.ButtonMouseClick
        Me.RequestOpenAppsFromStudents()
    End Sub

    ''' <summary>
    ''' Asks for one name and adds it, unchecked, to both lists; nothing is sent to STM until an
    ''' item is checked.
    ''' </summary>
    Private Sub btnAddByHand_ButtonMouseClick(ByVal sender As Object) Handles btnAddByHand.ButtonMouseClick
        Dim sAppName As String
        sAppName = InputBox(LOCAL.Text("BLAPP_DLG_GIVE_APPNAME", "Give application name"), LOCAL.Text("BLAPP_DLG_ADD_APP", "Add application to lists"), "")

        ' Verification done at AddItemToList, ending .exe is added when missing
        If sAppName.Trim.Length = 0 Then Exit Sub

        ' Example: "word" becomes "word.exe", while "Word.EXE" already ends in .exe and is kept.
        If (sAppName.ToUpperInvariant.EndsWith(".exe".ToUpperInvariant, System.StringComparison.InvariantCulture) = False) Then
            sAppName = sAppName + ".exe"
        End If

        ' Add app
        AddItemToList(Me.lstDeniedApps, sAppName, "")
        ' Added to the denied list first, then to the allowed list; each list skips it on its own
        ' if it is excluded or already there.
        AddItemToList(Me.lstAllowedApps, sAppName, "")

    End Sub

    ''' <summary>
    ''' Accepts dropped text only: a ';'-separated string, as built by AppsList_ItemDrag, is split
    ''' and each non-empty piece is added to the list it was dropped on, unchecked.
    ''' </summary>
    Private Sub AppsList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAllowedApps.DragDrop, lstDeniedApps.DragDrop

        Dim sText As String
        Dim sFiles() As String
        Dim nIndex As Integer

        If e.Data.GetDataPresent(DataFormats.Text) = True Then
            sText = CStr(e.Data.GetData(DataFormats.Text))

            ' Example: "a.exe;b.exe" adds two items; text with no ';' is added as one name below.
            If sText.Contains(";") Then
                sFiles = sText.Split(";")

                For nIndex = 0 To sFiles.Length - 1
                    If sFiles(nIndex).Length > 0 Then
                        AddItemToList(CType(sender, ListView), sFiles(nIndex), "")
                    End If
                Next
                Exit Sub
            End If

            ' A single name is passed on untrimmed; AddItemToList trims it and checks it against
            ' the exclusions and duplicates.
            AddItemToList(CType(sender, ListView), sText, "")
        End If

    End Sub

    ''' <summary>
    ''' Shows the copy cursor for text or dropped files; other data shows the no-drop cursor.
    ''' </summary>
    Private Sub Appslist_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAllowedApps.DragEnter, lstDeniedApps.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Or e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Every check or uncheck made by the operator sends the whole checked list of that ListView to
    ''' STM; code that sets check marks raises m_bUpdatingAppList so this handler skips them.
    ''' </summary>
    Private Sub AppsList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstAllowedApps.ItemChecked, lstDeniedApps.ItemChecked
        If Not Me.m_bUpdatingAppList Then
            UpdateAppListToSTM(e.Item.ListView)
        End If
    End Sub

    ''' <summary>
    ''' Starts a copy drag of the selected names, joined with ';', so they can be dropped into the
    ''' other list.
    ''' </summary>
    Private Sub AppsList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstAllowedApps.ItemDrag, lstDeniedApps.ItemDrag
        Dim appList As ListView
        Dim sText As New StringBuilder
        Dim item As ListViewItem
        Dim oDataObject As DataObject

        appList = CType(sender, ListView)

        ' Start drag and drop only if there is something selected
        If appList.Items.Count = 0 Then Exit Sub
        ' The ItemDrag event can come without a selection; nothing is dragged then.
        If appList.SelectedItems.Count = 0 Then Exit Sub

        ' Combine selected items
        For Each item In appList.Items
            If item.Selected Then
                sText.Append(item.Text)
                sText.Append(";")
            End If
        Next
        ' At least one item was appended because SelectedItems is not empty, so removing the
        ' trailing ';' is always possible.
        sText.Remove(sText.Length - 1, 1)

        ' Validate coordinates & start d'n'd
        oDataObject = New DataObject()
        oDataObject.SetData(DataFormats.Text, sText.ToString)
        ' Copy effect only: the names stay in the source list and the drop target adds its own
        ' unchecked items.
        appList.DoDragDrop(CObj(oDataObject), DragDropEffects.Copy)
    End Sub

    ''' <summary>
    ''' Clears the status line when the timer started by WriteStatus fires.
    ''' </summary>
    Private Sub tmrStatus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        lblStatus.Text = ""
    End Sub

    ''' <summary>
    ''' After Load, a new target selection clears all check marks, checks the new target's stored
    ''' names, shows its block mode and asks for its open applications. Names from the previous
    ''' target stay in the lists, unchecked.
    ''' </summary>
    Private Sub cboTarget_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTarget.SelectedIndexChanged
        Dim oTarget As Object

        If m_bFormLoaded Then

            ' Get selected target
            oTarget = GetCurrentTarget()

            ' A selection with no TargetObjects entry, such as index -1, is ignored.
            If Not oTarget Is Nothing Then

                ' Clear listview cehckmarks
                Me.ClearCheckmarksFromListItems()

                ' Update lists from STM
                Me.UpdateAppListsWithBlockedApps(oTarget)

                ' Update buttons
                Me.UpdateControlsByBlockMode()

                ' Request open applications from students, also request tree rebuild
                Me.RequestOpenAppsFromStudents()
            End If
        End If
    End Sub

End Class
