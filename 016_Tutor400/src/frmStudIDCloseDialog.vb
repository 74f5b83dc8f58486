''' <summary>
'''   Dialog, which is shown after host close, when there are some students
'''   without of non unique student ID's.
'''   User can choose, whether ID's should be requested from all students 
'''   or only the missing ones.
''' </summary>
Public Class frmStudIDCloseDialog


#Region "Class Member Declarations"
    Private WithEvents btnCancel As CmdButton.CmdButton
    Private WithEvents btnApply As CmdButton.CmdButton


    ''' <summary>
    ''' Read only by the Load handler to pick the message and option texts, so DuplicateIDsFound
    ''' must be set before the dialog is shown; setting it later leaves the texts unchanged.
    ''' </summary>
    Private m_bDuplicateIDsFound As Boolean


#End Region

#Region "Load Operations"

    ''' <summary>
    '''   Initialize dialog, icons and user data entry controls
    ''' </summary>
    ''' <remarks>
    '''   If unique ID's hasn't been entered by all students, when host is closing,
    '''   and the session will be saved, this dialog will be shown.
    ''' </remarks>
    Private Sub frmStudIDCloseDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.Text = APPMODEL.ActiveSession.Activity.Name

        picIcon.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Question.Handle)

        pnlClose.BackColor = System.Drawing.Color.Transparent

        Me.BackColor = BRAND.CurrentBrand.BackGroundColor()

        With Me.lblCloseText
            ' Layout is chained: each control below is placed relative to the one set just before
            ' it, so reordering these blocks or moving a control shifts everything after it.
            .Location = New Point(picIcon.Left + picIcon.Width + 20, picIcon.Top)
            .Size = New Size(Me.Width - .Left - 10, picIcon.Height - 10)

            ' True switches both this label and the second option to wording about equal IDs;
            ' otherwise both speak only of missing IDs.
            If m_bDuplicateIDsFound = True Then
                .Text = LOCAL.Text("ACT_AP_DLG_EQUALIDS", "Some of the student ID's are equal.")
            Else
                .Text = LOCAL.Text("ACT_AP_DLG_MISSING_ID", "Some of the student ID's are missing.")
            End If
            .Visible = True
        End With

        With Me.lblInfo
            .Location = New Point(lblCloseText.Left, lblCloseText.Top + lblCloseText.Height)
            .Size = New Size(lblCloseText.Width, 30)
            .Text = LOCAL.Text("ACT_AP_DLG_UNIQUEREQ", "Student ID's should be unique and not empty!") & vbNewLine & LOCAL.Text("ACT_AP_DLG_WHATTODO", "What would you like to do?")
        End With

        With Me.rbAskFromAll
            .Location = New Point(lblInfo.Left, lblInfo.Top + lblInfo.Height + 10)
            .Text = LOCAL.Text("ACT_AP_RB_REQ_ALL", "Request ID from all students in current session")
            .Size = New Size(lblInfo.Width, 30)
            .Visible = True
        End With

        With Me.rbAskFromMissing
            .Location = New Point(lblInfo.Left, rbAskFromAll.Top + rbAskFromAll.Height)
            ' The second option takes the opposite of the first option's state at load time, so an
            ' AskFromAll value assigned before showing decides which option starts selected.
            .Checked = Not rbAskFromAll.Checked
            .Height = 30
            If m_bDuplicateIDsFound = True Then
                rbAskFromMissing.Text = LOCAL.Text("ACT_AP_RB_REQ_UNIQUEORMISSING", "Request ID from students who has not entered it or who has entered equal ID's")
            Else
                rbAskFromMissing.Text = LOCAL.Text("ACT_AP_RB_REQ_MISSING", "Request ID only from students who has not entered it")
            End If
            .Visible = True
        End With
        ' The panel is sized to end 20 pixels below the last option, and the buttons are then
        ' positioned from the panel's bottom edge.
        pnlClose.Height = rbAskFromMissing.Top + rbAskFromMissing.Height + 20

        ' The buttons are created here rather than in the designer; assigning them to the
        ' WithEvents fields is what connects the ButtonMouseClick handlers below.
        Me.btnCancel = New CmdButton.CmdButton()
        Me.Controls.Add(Me.btnCancel)
        With btnCancel
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            ' Cancel sits 20 pixels in from the form's right edge and 10 pixels below the panel;
            ' Apply is placed 5 pixels to its left on the same row, so Cancel must be positioned
            ' first.
            .Location = New Point(Me.Width - .Width - 20, pnlClose.Top + pnlClose.Height + 10)
            .ButtonText = LOCAL.Text("ACT_AP_BTN_CANCEL", "Cancel")
        End With

        Me.btnApply = New CmdButton.CmdButton()
        Me.Controls.Add(Me.btnApply)
        With btnApply
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton150_20
            .Location = New Point(Me.btnCancel.Left - .Width - 5, Me.btnCancel.Top)
            .ButtonText = LOCAL.Text("ACT_AP_BTN_SEND", "Send requests")
        End With

        ' The form height follows the button row plus a 40 pixel margin, so the form grows or
        ' shrinks with the label and option sizes above.
        Me.Height = btnApply.Top + btnApply.Height + 40
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Regulates, whether ID's same be request from all students or 
    ''' only the missing ones.
    ''' </summary>
    Public Property AskFromAll() As Boolean
        Get
            ' Reflects the user's choice after the dialog closes; before load it returns whatever
            ' was last assigned.
            Return rbAskFromAll.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.rbAskFromAll.Checked = Value
        End Set
    End Property

    Public WriteOnly Property DuplicateIDsFound() As Boolean
        Set(ByVal Value As Boolean)
            m_bDuplicateIDsFound = Value
        End Set
    End Property


    Public ReadOnly Property AskFromDuplicates() As Boolean
        Get
            ' True when the second option is selected; its text covers students with missing IDs
            ' and, when duplicates were flagged, students with equal IDs too.
            Return Me.rbAskFromMissing.Checked
        End Get
    End Property

#End Region

#Region "Control Events"

    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        ' DialogResult is set before Close so a caller using ShowDialog receives Cancel here and
        ' OK from the Apply button.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnApply_ButtonMouseClick(ByVal sender As Object) Handles btnApply.ButtonMouseClick
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

End Class
