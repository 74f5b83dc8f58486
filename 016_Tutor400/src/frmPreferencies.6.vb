''' <summary>
'''     Summary description for frmPreferencies.
''' </summary>
Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form
#Region "Controls"

#End Region


#Region "KeyDown"

    ''' <summary>
    ''' Partial class of the preferences form that handles its keyboard shortcuts, closing, two
    ''' retry links for saving settings, and switching between its tabbed panels. Enter and Escape
    ''' are routed to the close button, and Escape closes the form through the same handler as a
    ''' mouse click. Each link click retries one save and hides the link only if that save succeeds.
    ''' The five tab buttons share one handler, which makes the clicked button the only one pressed
    ''' and shows the panel that matches its name.
    ''' </summary>
    Private Sub frmPreferencies_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter only moves focus to the close button and does not close the form.
                btnClose.Focus()
            Case Keys.Escape
                ' Escape closes the form only while m_bInputCtrlOpen is False.
                If Not m_bInputCtrlOpen Then
                    btnClose_ButtonMouseClick(btnClose)
                End If
        End Select
    End Sub
#End Region


#Region "ButtonEventHandlers"

    Private Sub btnClose_ButtonMouseClick(sender As System.Object) Handles btnClose.ButtonMouseClick
        Me.Close()
    End Sub


#End Region
    Private Sub lnkApplicationException_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) _
            Handles lnkApplicationException.LinkClicked
        ' ShowWriteErrors is True only for this one WriteAppSettings call and is reset to False
        ' afterward, whether or not the write succeeds.
        APPSETTINGS.ShowWriteErrors = True
        ' On success the link is hidden. On failure it stays visible and its color is reset to
        ' blue, so the user can retry.
        If APPSETTINGS.WriteAppSettings Then
            lnkApplicationException.Visible = False
        Else
            lnkApplicationException.Visible = True
            lnkApplicationException.LinkColor = Color.Blue
        End If
        APPSETTINGS.ShowWriteErrors = False
    End Sub

    Private Sub lnkTutorFileException_LinkClicked(sender As Object, e As _
            LinkLabelLinkClickedEventArgs) Handles lnkTutorFileException.LinkClicked
        Dim sTutorFileDirectory As String = ""
        Dim bDirExceptionOccur As Boolean
        ' The save is attempted only if the directory check passes. Failing either the check or
        ' the save sets bDirExceptionOccur.
        If IsDirWritable(APPMODEL.TutorPreference.ConfigFilePath, sTutorFileDirectory) Then
            bDirExceptionOccur = Not SaveTutorConfigFileSettings()
        Else
            bDirExceptionOccur = True
        End If
        If bDirExceptionOccur Then
            lnkTutorFileException.LinkColor = Color.Blue
            ' The warning combines localized texts, with English defaults, and the current user
            ' name and config file path.
            MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSDIR_ERR_3",
                    "Current user does not have writing privileges to the Tutor configuration file and therefor changes in Tutor preferences will not be saved.") _
                            & vbNewLine & vbNewLine & LOCAL.Text("CTF_DLG_USER", "User:") _
                            & "  " & Environment.UserName & vbNewLine & LOCAL.Text("CTF_DLG_DIR", "Directory:") _
                            & "  " & APPMODEL.TutorPreference.ConfigFilePath, BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                            LOCAL.MessageBoxOption)
        Else
            ' The link disappears once the tutor config save succeeds.
            lnkTutorFileException.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all five tab buttons so that they behave as a single-choice group.
    ''' </summary>
    Private Sub TabButton_Click(sender As Object) Handles btnTutor.ButtonMouseClick, btnLogin.ButtonMouseClick, _
            btnSettings.ButtonMouseClick, btnLiveStream.ButtonMouseClick, btnSystem.ButtonMouseClick
        ' Each button other than the sender is set to the up state, leaving at most the clicked
        ' one pressed.
        If sender Is btnTutor = False Then
            btnTutor.ButtonState = CmdButton.CmdButton.ButtonStateType.bstUp
        End If
        If sender Is btnLogin = False Then
            btnLogin.ButtonState = CmdButton.CmdButton.ButtonStateType.bstUp
        End If
        If sender Is btnSettings = False Then
            btnSettings.ButtonState = CmdButton.CmdButton.ButtonStateType.bstUp
        End If
        If sender Is btnLiveStream = False Then
            btnLiveStream.ButtonState = CmdButton.CmdButton.ButtonStateType.bstUp
        End If
        If sender Is btnSystem = False Then
            btnSystem.ButtonState = CmdButton.CmdButton.ButtonStateType.bstUp
        End If

        ' The sender is cast to CmdButton, because only CmdButton controls raise ButtonMouseClick
        ' here.
        Dim pBtn As CmdButton.CmdButton = CType(sender, CmdButton.CmdButton)
        pBtn.ButtonState = CmdButton.CmdButton.ButtonStateType.bstDown
        pBtn.Focus()

        ' Panels are chosen by the control's Name string. If a button is renamed without updating
        ' its case, no case matches and the visible panel does not change.
        Select Case pBtn.Name
            Case "btnTutor"
                pnlLogin.Visible = False
                pnlSettings.Visible = False
                pnlLiveStream.Visible = False
                pnlSystem.Visible = False
                pnlTutor.Visible = True
            Case "btnLogin"
                pnlTutor.Visible = False
                pnlSettings.Visible = False
                pnlLiveStream.Visible = False
                pnlSystem.Visible = False
                pnlLogin.Visible = True
            Case "btnLicense"
                pnlTutor.Visible = False
                pnlLogin.Visible = False
                pnlSettings.Visible = False
                pnlLiveStream.Visible = False
                pnlSystem.Visible = False
            Case "btnSettings"
                pnlLogin.Visible = False
                pnlTutor.Visible = False
                pnlLiveStream.Visible = False
                pnlSystem.Visible = False
                pnlSettings.Visible = True
            Case "btnLiveStream"
                pnlLogin.Visible = False
                pnlTutor.Visible = False
                pnlSettings.Visible = False
                pnlSystem.Visible = False
                pnlLiveStream.Visible = True
            Case "btnSystem"
                pnlLogin.Visible = False
                pnlTutor.Visible = False
                pnlSettings.Visible = False
                pnlLiveStream.Visible = False
                pnlSystem.Visible = True
        End Select
    End Sub
End Class
