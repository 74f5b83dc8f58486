' Asks the user which student-chat shutdown actions to take and reports the choices back to the
' code that opened it. The Load handler stacks a label and three checkboxes top to bottom, then
' creates Apply and Cancel buttons below the panel and sizes the form to fit. When the form
' closes, the checkbox states are copied into private fields that the three read-only properties
' expose. The buttons only set DialogResult and close, so callers should check DialogResult before
' acting on the properties.
Imports System.ComponentModel


Public Class frmChatCloseDialog

    Private WithEvents btnCancel As CmdButton.CmdButton
    Private WithEvents btnApply As CmdButton.CmdButton
    ''' <summary>
    ''' Set from chkEnable, so a checked box means chat should be disabled.
    ''' </summary>
    Private m_bDisable As Boolean
    Public ReadOnly Property DisableChat() As Boolean
        Get
            Return Me.m_bDisable
        End Get
    End Property

    Private m_bCloseView As Boolean
    Public ReadOnly Property CloseView() As Boolean
        Get
            Return Me.m_bCloseView
        End Get
    End Property

    Private m_bClearHistory As Boolean
    Public ReadOnly Property ClearHistory() As Boolean
        Get
            Return Me.m_bClearHistory
        End Get
    End Property

    Private Sub frmChatCloseDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = modMain.APPVIEW.Icon
        Me.BackColor = modMain.BRAND.APPBG_COLOR
        Me.Text = modMain.LOCAL.Text("CHAT_TITLE", "Chat")

        lblCloseText.Text = modMain.LOCAL.Text("CHAT_DLG_CLOSE_Q", "The Chat feature has been activated for students. What would you like to do?")
        lblCloseText.Visible = True
        ' Each control's Top is the bottom of the one above it, e.g. a label at Top 10 with Height
        ' 40 puts chkEnable at 50.
        chkEnable.Top = lblCloseText.Top + lblCloseText.Height
        chkEnable.Text = modMain.LOCAL.Text("CHAT_CHK_PREVENT", "Prevent students from sending chat messages")
        chkEnable.Visible = True
        chkVisible.Top = chkEnable.Top + chkEnable.Height
        chkVisible.Text = modMain.LOCAL.Text("CHAT_CHK_CLOSE", "Close student chat views")
        chkVisible.Visible = True
        chkClear.Top = chkVisible.Top + chkVisible.Height
        chkClear.Text = modMain.LOCAL.Text("CHAT_CHK_CLEAR", "Clear chat history")
        chkClear.Visible = True
        ' The panel ends 20 pixels below the last checkbox, which sets where the buttons go.
        pnlClose.Height = chkClear.Top + chkClear.Height + 20

        'button apply
        btnApply = New CmdButton.CmdButton()
        Me.Controls.Add(btnApply)
        With btnApply
            .Parent = Me
            .ButtonImageList = modMain.BRAND.ilstButton150_20
            .Location = New Point(lblCloseText.Left, pnlClose.Top + pnlClose.Height)
            .ButtonText = modMain.LOCAL.Text("CHAT_BTN_APPLYCLOSE", "Apply and close")
        End With

        'button cancel
        btnCancel = New CmdButton.CmdButton()
        Me.Controls.Add(btnCancel)
        With btnCancel
            .Parent = Me
            .ButtonImageList = modMain.BRAND.ilstButton75_20
            ' Cancel sits 10 pixels to the right of Apply, on the same row.
            .Location = New Point(btnApply.Left + btnApply.Width + 10, btnApply.Top)
            .ButtonText = modMain.LOCAL.Text("CHAT_BTN_CANCEL", "Cancel")
        End With

        ' The form height is computed from the buttons because they are created at run time.
        Me.Height = btnApply.Top + btnApply.Height + 45

    End Sub


    ''' <summary>
    ''' Runs on every close, including Cancel and the title-bar close box, so the properties are
    ''' filled even when the dialog is not confirmed.
    ''' </summary>
    Private Sub frmChatCloseDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.m_bCloseView = chkVisible.Checked
        Me.m_bClearHistory = chkClear.Checked
        Me.m_bDisable = chkEnable.Checked
    End Sub

    Private Sub btnApply_ButtonMouseClick(ByVal sender As Object) Handles btnApply.ButtonMouseClick
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
