' Collects a student name plus at least one of computer name, login name and MAC address, and adds
' a new student icon to the classroom layout. Load places every control in code as a running
' top-to-bottom stack and sizes the form to fit. Each text change re-validates the four inputs and
' switches the Add button on or off. Add runs an optional duplicate check against
' APPMODEL.UsersList, builds a clsUser for the active session's controller, then calls
' MySTM.JoinClassroomStudents with the corridor.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

Public Class frmIconCreator

#Region " Private Const, Enum, Property and Variable "

    ''' <summary>
    ''' Read once from the current brand when the form is constructed; Load also copies it to the
    ''' bottom panel through pnlCaption.
    ''' </summary>
    Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor
    ''' <summary>
    ''' Both buttons are created in code, and WithEvents lets the Handles clauses below bind their
    ''' ButtonMouseClick events.
    ''' </summary>
    Private WithEvents btnAdd As CmdButton.CmdButton = New CmdButton.CmdButton
    Private WithEvents btnClose As CmdButton.CmdButton = New CmdButton.CmdButton

#End Region

#Region " Form "

    ''' <summary>
    ''' Each Top is computed from the previous control's Top and Height, so these assignments must
    ''' stay in this order.
    ''' </summary>
    Private Sub frmIconCreator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BackColor = BRAND.CurrentBrand.BackGroundColor
        Me.Icon = APPVIEW.Icon

        Me.MaximizeBox = False
        ' Width is fixed before the panels and right-aligned buttons are sized from Me.Width.
        Me.Width = 400

        With Me.pnlCaption
            .BackColor = CAPTION_BG_COLOR
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, 110)
        End With
        Me.lblCaption.Location = New Point(15, 15)
        Me.lblCaptionInfo.Location = New Point(Me.lblCaption.Left + 11, Me.lblCaption.Top + Me.lblCaption.Height + 5)
        Me.lblCaptionInfo.Width = Me.Width - Me.lblCaptionInfo.Left - 30
        Me.lblCaptionInfo.Height = 50

        Me.lblName.Top = Me.pnlCaption.Top + Me.pnlCaption.Height + 20
        Me.txtName.Top = Me.lblName.Top + Me.lblName.Height
        Me.lblPCName.Top = Me.txtName.Top + Me.txtName.Height + 10
        Me.txtPCName.Top = Me.lblPCName.Top + Me.lblPCName.Height
        Me.lblLoginName.Top = Me.txtPCName.Top + Me.txtPCName.Height + 10
        Me.txtLoginName.Top = Me.lblLoginName.Top + Me.lblLoginName.Height
        Me.lblMAC.Top = Me.txtLoginName.Top + Me.txtLoginName.Height + 10
        Me.txtMAC.Top = Me.lblMAC.Top + Me.lblMAC.Height

        With Me.btnAdd
            Me.Controls.Add(Me.btnAdd)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonIconList = BRAND.ilstButtonIcons
            ' Icon 77 matches the disabled look that EnableControls uses, since Add stays disabled
            ' until ValidateInputs passes.
            .ButtonIconIndex = 77
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            ' Right-aligned 30 px from the form edge, level with the MAC textbox.
            .Location = New Point(Me.Width - .Width - 30, Me.txtMAC.Top)
            .Enabled = False
        End With

        Me.chkClearInputs.Top = Me.btnAdd.Top + Me.btnAdd.Height + 10
        Me.chkWarnDuplicates.Top = Me.chkClearInputs.Top + Me.chkClearInputs.Height
        Me.chkWarnDuplicates.Height = 36
        Me.chkWarnDuplicates.Width = Me.txtLoginName.Width
        Me.chkWarnDuplicates.TextAlign = ContentAlignment.BottomLeft

        ' Texts are assigned before the bottom panel and form height are derived from
        ' chkWarnDuplicates.
        CultureChanged()

        With Me.pnlBottom
            .Size = New Size(Me.Width, 40)
            .Location = New Point(0, Me.chkWarnDuplicates.Top + Me.chkWarnDuplicates.Height + 20)
            .BackColor = Me.pnlCaption.BackColor
        End With

        With Me.btnClose
            Me.pnlBottom.Controls.Add(Me.btnClose)
            .Parent = Me.pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            ' Centred vertically in the 40 px panel; a 20 px tall button gets Y = (40 - 20) / 2 =
            ' 10.
            .Location = New Point(Me.pnlBottom.Width - Me.btnClose.Width - 30, CInt((Me.pnlBottom.Height - Me.btnClose.Height) / 2))
            .TabStop = False
        End With

        ' The form ends 25 px below the bottom panel, so its height follows the whole stack above.
        Me.Height = Me.pnlBottom.Top + Me.pnlBottom.Height + 25

    End Sub

    Private Sub btnAdd_ButtonMouseClick(ByVal sender As Object) Handles btnAdd.ButtonMouseClick

        ' When the warning box is unchecked, VerifyDuplicates returns True at once; a No or Cancel
        ' answer creates nothing and keeps the inputs.
        If VerifyDuplicates() Then

            CreateStudentView()
            MySTM.JoinClassroomStudents(MySTM.Corridor)

            If Me.chkClearInputs.Checked = True Then
                Me.txtName.Text = ""
                Me.txtLoginName.Text = ""
                Me.txtMAC.Text = ""
                Me.txtPCName.Text = ""
                ' When unchecked, the inputs are left as they are, so a similar student can be
                ' entered by editing them.
                Me.txtName.Focus()
            End If

        End If

    End Sub

    Private Sub btnClose_ButtonMouseClick(ByVal sender As Object) Handles btnClose.ButtonMouseClick
        Me.Close()
    End Sub

    Private Sub Input_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, _
                                                                                               txtPCName.TextChanged, _
                                                                                               txtLoginName.TextChanged, txtMAC.TextChanged
        ' Any of the four textboxes changing re-runs the same validation and updates the button
        ' state.
        EnableControls(ValidateInputs)
    End Sub

#End Region

#Region " Private Routines "

    ''' <summary>
    ''' Each text is looked up by key with an English fallback; the name label gets an asterisk
    ''' because ValidateInputs requires it.
    ''' </summary>
    Private Sub CultureChanged()

        Me.Text = LOCAL.Text("ICO_TITLE", "Add new student icons to layout")
        Me.lblCaption.Text = LOCAL.Text("ICO_INFO", "Creating student icons")
        Me.lblCaptionInfo.Text = LOCAL.Text("ICO_INFOTEXT", "You can create and add student icons to layout by giving necessary information of the student workstation. At least one identifying information has to be given. Mandatory inputs are marked with asterisk (*)")
        Me.lblName.Text = "* " & LOCAL.Text("ICO_STUDNAME", "Student name")
        Me.lblPCName.Text = LOCAL.Text("ICO_COMPNAME", "Computer name")
        Me.lblLoginName.Text = LOCAL.Text("ICO_USERNAME", "User name (login name)")
        Me.lblMAC.Text = LOCAL.Text("ICO_MADADDR", "Computer MAC address")

        Me.btnAdd.ButtonText = LOCAL.Text("ICO_BTN_ADD", "Add")
        Me.btnAdd.ButtonToolTip = LOCAL.Text("ICO_TTIP_ADD", "Adds icon to layout and verifies, if there is matching student waiting in the corridor")
        Me.btnClose.ButtonText = LOCAL.Text("ICO_BTN_CLOSE", "Close")

        Me.chkClearInputs.Text = LOCAL.Text("ICO_CHK_CLEARINP", "Clear inputs after adding the icon")
        Me.chkWarnDuplicates.Text = LOCAL.Text("ICO_CHK_WARN", "Warn if given identification information has been found in current layout")

    End Sub

    ''' <summary>
    ''' The new user takes a free classroom point and an ID from frmCorridor. It is added to the
    ''' controller before Initialize is called, and SaveClassfile is then raised.
    ''' </summary>
    Private Sub CreateStudentView()

        Dim oStudentView As clsUser = New clsUser

        Dim pNew As Point = APPMODEL.Controller.GetFreeClassroomPoint 'modMain
        oStudentView.Location = pNew
        oStudentView.ID = frmCorridor.GetUniqueID
        oStudentView.Name = Me.txtName.Text.Trim

        With oStudentView
            ' Both fields take the ID string, so an ID of 12 gives "12" for each.
            .WSDomain = .ID.ToString
            .WSNumber = .ID.ToString
            .MACAddress = Me.txtMAC.Text.Trim
            .LoginName = Me.txtLoginName.Text.Trim
            .ComputerName = Me.txtPCName.Text.Trim
        End With

        APPMODEL.ActiveSession.Controller.StudentAdd(oStudentView)
        oStudentView.Initialize()

        APPMODEL.SaveClassfile = True

    End Sub

    ''' <summary>
    ''' Icon 37 shows the enabled state and 77 the disabled one; ButtonRefresh redraws the button
    ''' after the change.
    ''' </summary>
    Private Sub EnableControls(ByVal bEnable As Boolean)

        Me.btnAdd.Enabled = bEnable
        If bEnable = True Then
            Me.btnAdd.ButtonIconIndex = 37
        Else
            Me.btnAdd.ButtonIconIndex = 77
        End If
        Me.btnAdd.ButtonRefresh()

    End Sub

    ''' <summary>
    ''' The name is required, and the three identifier lengths are summed after trimming, so the sum
    ''' is zero only when all three are blank. For example, name "Anna" with MAC " " gives 0 + 0 + 0
    ''' = 0, which returns False.
    ''' </summary>
    Private Function ValidateInputs() As Boolean

        If Me.txtName.Text.Trim.Length = 0 Then
            Return False
        ElseIf Me.txtPCName.Text.Trim.Length + Me.txtLoginName.Text.Trim.Length + Me.txtMAC.Text.Trim.Length = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns True to go on adding and False to stop. Name, computer name, login name and MAC are
    ''' checked in that order; the first match shows a dialog whose answer decides, and the
    ''' remaining checks are skipped.
    ''' </summary>
    Private Function VerifyDuplicates() As Boolean

        If Me.chkWarnDuplicates.Checked = False Then
            Return True
        End If

        ' Seeded with the typed name, upper-cased and mapped to Nothing, so a layout user's key
        ' can match either the typed name or an earlier user's name. Comparisons trim the input
        ' and ignore case, so " anna " matches "Anna".
        Dim oUsers As SortedList = New SortedList
        Dim oUser As clsUser = Nothing
        oUsers.Add(Me.txtName.Text.Trim.ToUpperInvariant, oUser)

        For Each oUser In APPMODEL.UsersList.Values

            If oUsers.ContainsKey(oUser.Name.ToUpperInvariant) = True Then

                ' The key matched an earlier user with the same name rather than the typed name.
                ' That user is skipped here; the later identifier checks read every user in the
                ' layout.
                If oUser.Name.ToUpperInvariant.Equals(Me.txtName.Text.Trim.ToUpperInvariant) = False Then
                    Continue For
                End If

                If ShowDuplicateMsg(LOCAL.Text("ICO_DLG_STUDNAME_EXISTS", "Given Student name already exists in the layout.")) Then
                    Return True
                Else
                    Return False
                End If

            Else
                ' SortedList.Add throws on an existing key; the ContainsKey test above ensures Add
                ' only receives new keys.
                oUsers.Add(oUser.Name.ToUpperInvariant, oUser)
            End If

        Next

        ' Blank identifiers are not compared, so an empty field cannot match users whose value is
        ' also empty.
        If Me.txtPCName.Text.Trim.Length > 0 Then

            For Each oUser In APPMODEL.UsersList.Values

                If Me.txtPCName.Text.Trim.ToUpperInvariant.Equals(oUser.ComputerName.ToUpperInvariant) = True Then
                    If ShowDuplicateMsg(LOCAL.Text("ICO_DLG_COMPNAME_EXISTS", "Given Computer name already exists.")) Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            Next

        End If

        If Me.txtLoginName.Text.Trim.Length > 0 Then

            For Each oUser In APPMODEL.UsersList.Values

                If Me.txtLoginName.Text.Trim.ToUpperInvariant.Equals(oUser.LoginName.ToUpperInvariant) = True Then
                    If ShowDuplicateMsg(LOCAL.Text("ICO_DLG_USERNAME_EXISTS", "Given User name (login name) already exists.")) Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            Next

        End If

        If Me.txtMAC.Text.Trim.Length > 0 Then

            For Each oUser In APPMODEL.UsersList.Values

                If Me.txtMAC.Text.Trim.ToUpperInvariant.Equals(oUser.MACAddress.ToUpperInvariant) = True Then
                    If ShowDuplicateMsg(LOCAL.Text("ICO_DLG_MAC_EXISTS", "Given Computer MAC address already exists.")) Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            Next

        End If

        ' No identifier matched any user, or none was entered besides the name.
        Return True

    End Function

    ''' <summary>
    ''' Only Yes returns True; No, Cancel or closing the box returns False. Yes is the default
    ''' button.
    ''' </summary>
    Private Function ShowDuplicateMsg(ByVal sText As String) As Boolean

        Return MessageBox.Show(sText & " " & vbNewLine & LOCAL.Text("ICO_DLG_CONTINUE", "Would you like to continue?"), BRAND.THISAPPLICATION_NAME, _
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, _
                        LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Yes

    End Function

#End Region

End Class
