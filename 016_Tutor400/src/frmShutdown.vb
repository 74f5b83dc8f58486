' Dialog that sends log off, restart or shut down to student PCs for Model.ShutDownTarget, which
' is handled as one user, the active session, or all students. Load stacks the buttons and
' checkbox inside the group box, sizes the form from that layout, then applies localized texts.
' Each operation button asks for confirmation, turns off views of the target, and calls
' MySTM.Shutdown with an exit-method constant and the save checkbox. On success it reports, clears
' APPMODEL.ShutDownTarget and closes; on failure the dialog stays open. Model must be set before
' Load, because Load ends in UpdateTargetText, which reads the target's type.
Imports Tutor.Shared.Utils

Public Class frmShutdown

  ''' <summary>
  ''' Field initializer, so the brand colour is read once, when the form is constructed.
  ''' </summary>
  Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor()
  Private m_oModel As clsAppModel

  Private Sub frmShutdown_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Icon = APPVIEW.Icon
    Me.BackColor = BRAND.APPBG_COLOR
    lblCaption.Text = ""
    lblCaption.Width = 220
    ' The group box starts directly below the caption, shifted 3 pixels left, and matches the
    ' caption's 220 width.
    gbControls.Location = New Point(lblCaption.Left - 3, lblCaption.Top + lblCaption.Height)
    gbControls.Width = lblCaption.Width
    With btnShutdown
      gbControls.Controls.Add(btnShutdown)
      .Parent = gbControls
      .ButtonImageList = BRAND.ilstButton150_20
      .ButtonIconList = BRAND.ilstButtonIcons
      .ButtonIconIndex = 15
      .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
      ' Centres the button horizontally; for example, a 220-wide group box and a 150-wide button
      ' give X = 35. VB's CInt rounds half to even, so (220-151)/2 = 34.5 gives 34.
      .Location = New Point(CInt((gbControls.Width - .Width) / 2), LogicalToDeviceUnits(25))
    End With

    With btnRestart
      gbControls.Controls.Add(btnRestart)
      .Parent = gbControls
      .ButtonImageList = BRAND.ilstButton150_20
      .ButtonIconList = BRAND.ilstButtonIcons
      .ButtonIconIndex = 14
      .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
      ' Each following button sits 10 logical units below the previous one; LogicalToDeviceUnits
      ' scales the gaps to the current DPI.
      .Location = New Point(btnShutdown.Left, btnShutdown.Top + btnShutdown.Height + LogicalToDeviceUnits(10))
    End With
    With btnLogoff
      gbControls.Controls.Add(btnLogoff)
      .Parent = gbControls
      .ButtonImageList = BRAND.ilstButton150_20
      .ButtonIconList = BRAND.ilstButtonIcons
      .ButtonIconIndex = 13
      .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
      .Location = New Point(btnRestart.Left, btnRestart.Top + btnRestart.Height + LogicalToDeviceUnits(10))
    End With
    chkSave.Location = New Point(lblCaption.Left, btnLogoff.Top + btnLogoff.Height + LogicalToDeviceUnits(15))
    ' The group box height ends 15 units below the checkbox, so the box encloses every control
    ' added above.
    gbControls.Height = chkSave.Top + chkSave.Height + LogicalToDeviceUnits(15)
    With pnlBottom
      .Size = New System.Drawing.Size(Me.Width, 40)
      .Location = New Point(0, gbControls.Top + gbControls.Height + LogicalToDeviceUnits(5))
      .BackColor = CAPTION_BG_COLOR
      With btnClose
        pnlBottom.Controls.Add(btnClose)
        .Parent = pnlBottom
        .ButtonImageList = BRAND.ilstButton75_20
        ' Right-aligns the close button 30 units from the form's right edge.
        .Location = New System.Drawing.Point(Me.Width - .Width - LogicalToDeviceUnits(30), LogicalToDeviceUnits(8))
      End With
    End With
    ' The form height is derived from the bottom panel, so any change to the layout above moves
    ' the form's bottom edge.
    Me.Height = pnlBottom.Top + pnlBottom.Height + LogicalToDeviceUnits(40)
    ' Texts are applied after layout; CultureChanged is Friend, so it can also be called later to
    ' relocalize the open dialog.
    CultureChanged()
  End Sub

  Friend Sub CultureChanged()
    gbControls.Text = LOCAL.Text("SHUT_OPERATIONS", "Operations")
    Me.Text = LOCAL.Text("SHUT_TITLE", "Shutdown operations")
    btnLogoff.ButtonText = LOCAL.Text("SHUT_LOGOFF", "Log off")
    btnShutdown.ButtonText = LOCAL.Text("SHUT_DOWN", "Shut down")
    btnRestart.ButtonText = LOCAL.Text("SHUT_RESTART", "Restart")
    chkSave.Text = LOCAL.Text("SHUT_ALLOW", "Allow students to save their open files")
    btnClose.ButtonText = LOCAL.Text("SHUT_BTN_CLOSE", "Close")
    ' The caption is rebuilt too, because it combines a localized prefix with the target's name or
    ' label.
    UpdateTargetText()
  End Sub

  Public Sub UpdateTargetText()
    ' The target kind is chosen by comparing runtime types. A target of the same type as
    ' MYWORKSTATION is a single clsUser; the same type as the active session is a clsSession;
    ' anything else means all students. ShutDownTarget must not be Nothing here.
    If Me.Model.ShutDownTarget.GetType Is MYWORKSTATION.GetType Then
      Dim oTarget As clsUser = DirectCast(Me.Model.ShutDownTarget, clsUser)
      lblCaption.Text = LOCAL.Text("SHUT_TARGET_USER", "Target:") + "  " + oTarget.Name
    ElseIf Me.Model.ShutDownTarget.GetType Is APPMODEL.ActiveSession.GetType Then
      Dim oTarget As clsSession = DirectCast(Me.Model.ShutDownTarget, clsSession)
      lblCaption.Text = LOCAL.Text("SHUT_TARGET_SES", "Target:  Session") + " " + oTarget.Label
    Else
      lblCaption.Text = LOCAL.Text("SHUT_TARGET_ALL", "Target:  All students")
    End If
  End Sub

  ''' <summary>
  ''' Only Yes confirms; No, Cancel or closing the message box all return False.
  ''' </summary>
  Private Function ConfirmOperation(sOperation As String) As Boolean
    If MessageBox.Show(sOperation, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information) = DialogResult.Yes Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Returns whether the operation may go ahead. If the student is the classroom-wide or session
  ''' screen-transfer source, the user must confirm, and the transfer and instruct modes are then
  ''' ended and the source references cleared. Any other student returns True without a prompt.
  ''' </summary>
  Private Function IsTargetModelStudent(oStud As clsUser) As Boolean
    Dim sMsg As String = LOCAL.Text("SHUT_DLG_END_SCREENTRA_Q", "Student is currently a model student. Screentransfer will be also ended. Do you wish to continue?")
    If Me.Model.ScreenTransferSourceUser Is oStud Then
      If Not Me.ConfirmOperation(sMsg) Then
        Return False
      Else
        ' Transfer and instruct are ended while the source user is still known, because both calls
        ' take it as an argument; the references are cleared only afterwards.
        MySTM.ScreenTransfer(Me.Model.ScreenTransferSourceUser, False)
        MySTM.ClassroomInstruct(Me.Model.ScreenTransferSourceUser, False)
        Me.Model.ScreenTransferSourceUser = Nothing
        oStud.Session.ScreenTransferSourceUser = Nothing
        Return True
      End If
    ElseIf oStud.Session.ScreenTransferSourceUser Is oStud Then
      If Not Me.ConfirmOperation(sMsg) Then
        Return False
      Else
        MySTM.ScreenTransfer(oStud.Session, oStud.Session.ScreenTransferSourceUser, False)
        MySTM.SessionInstruct(oStud.Session, oStud.Session.ScreenTransferSourceUser, False)
        oStud.Session.ScreenTransferSourceUser = Nothing
        Return True
      End If
    End If
    Return True
  End Function

  Public Property Model() As clsAppModel
    Get
      Return m_oModel
    End Get
    Set(ByVal value As clsAppModel)
      m_oModel = value
    End Set
  End Property

  ''' <summary>
  ''' Logs off the target. For a single user it stops monitor and thumbnail views first; for a
  ''' session or all students it clears the monitored student and stops the matching thumbnail feed
  ''' before sending.
  ''' </summary>
  Private Sub btnLogoff_ButtonMouseClick(sender As Object) Handles btnLogoff.ButtonMouseClick
    Dim sMsg As String = LOCAL.Text("SHUT_DLG_LOGOFF_Q", "Student PC's will be logged off. Are you sure you want to continue?")
    If Me.ConfirmOperation(sMsg) Then
      Dim bSuccess As Boolean
      If Me.Model.ShutDownTarget.GetType Is MYWORKSTATION.GetType Then
        Dim oTarget As clsUser = DirectCast(Me.Model.ShutDownTarget, clsUser)
        ' A declined prompt returns before anything is sent and leaves the dialog open.
        If Not Me.IsTargetModelStudent(oTarget) Then Return
        If oTarget.MonitorView Then oTarget.MonitorView = False
        If oTarget.ThumbNailView Then
          ' Logoff stops the thumbnail feed through MySTM.ThumbNail before clearing the user's
          ' flag.
          MySTM.ThumbNail(oTarget, MYWORKSTATION, False)
          oTarget.ThumbNailView = False
        End If
        bSuccess = MySTM.Shutdown(oTarget, CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_LOGOFF, chkSave.Checked)
      Else
        If APPMODEL.MonitoredStudent IsNot Nothing Then APPMODEL.MonitoredStudent = Nothing
        If Me.Model.ShutDownTarget.GetType() Is APPMODEL.ActiveSession.GetType() Then
          Dim oTarget As clsSession = DirectCast(Me.Model.ShutDownTarget, clsSession)
          If APPMODEL.ActiveSession.is_thumbnail() Then
            MySTM.ThumbNail(APPMODEL.ActiveSession, MYWORKSTATION, False, False)
            APPMODEL.ActiveSession.ThumbNailView = False
          End If
          bSuccess = MySTM.Shutdown(oTarget, CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_LOGOFF, chkSave.Checked)
        Else
          If MySTM.is_thumbnail() Then
            MySTM.ThumbNail(MySTM.Classroom, MYWORKSTATION, False, False)
            APPMODEL.ThumbNailView = False
          End If
          ' With no target argument, the command applies to all students.
          bSuccess = MySTM.Shutdown(CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_LOGOFF, chkSave.Checked)
        End If
      End If
      ' Success clears the shared APPMODEL.ShutDownTarget, not Me.Model's copy, and closes.
      ' Failure only writes a status line, so the user can retry.
      If bSuccess Then
        APPVIEW.AppStatusWrite(LOCAL.Text("SHUT_LOGOFF_DONE", "Log off command has been sent succesfully"), True)
        APPMODEL.ShutDownTarget = Nothing
        Me.Close()
      Else
        APPVIEW.AppStatusWrite(LOCAL.Text("SHUT_LOGOFF_FAILED", "Sending Log off command has failed"))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same flow as log off with the reboot exit method. Views are turned off only by clearing the
  ''' flags, and the monitored student is left as it is.
  ''' </summary>
  Private Sub btnRestart_ButtonMouseClick(sender As Object) Handles btnRestart.ButtonMouseClick
    Dim sMsg As String = LOCAL.Text("SHUT_DLG_RESTART_Q", "Student PC's will be restarted. Are you sure you want to continue?")
    If Me.ConfirmOperation(sMsg) Then
      Dim bSuccess As Boolean
      If Me.Model.ShutDownTarget.GetType Is MYWORKSTATION.GetType Then
        Dim oTarget As clsUser = DirectCast(Me.Model.ShutDownTarget, clsUser)
        If Not Me.IsTargetModelStudent(oTarget) Then Return
        If oTarget.MonitorView Then oTarget.MonitorView = False
        If oTarget.ThumbNailView Then oTarget.ThumbNailView = False
        bSuccess = MySTM.Shutdown(oTarget, CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_REBOOT, chkSave.Checked)
      ElseIf Me.Model.ShutDownTarget.GetType Is APPMODEL.ActiveSession.GetType Then
        Dim oTarget As clsSession = DirectCast(Me.Model.ShutDownTarget, clsSession)
        If APPMODEL.ActiveSession.ThumbNailView Then
          APPMODEL.ActiveSession.ThumbNailView = False
        End If
        bSuccess = MySTM.Shutdown(oTarget, CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_REBOOT, chkSave.Checked)
      Else
        If APPMODEL.ThumbNailView Then
          APPMODEL.ThumbNailView = False
        End If
        bSuccess = MySTM.Shutdown(CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_REBOOT, chkSave.Checked)
      End If
      If bSuccess Then
        APPVIEW.AppStatusWrite(LOCAL.Text("SHUT_RESTART_DONE", "Restart command has been sent succesfully"), True)
        APPMODEL.ShutDownTarget = Nothing
        Me.Close()
      Else
        APPVIEW.AppStatusWrite(LOCAL.Text("SHUT_RESTART_FAILED", "Sending Restart command has failed"))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same flow as restart, but with the shutdown exit method.
  ''' </summary>
  Private Sub btnShutdown_ButtonMouseClick(sender As Object) Handles btnShutdown.ButtonMouseClick
    Dim sMsg As String = LOCAL.Text("SHUT_DLG_SHUT_Q", "Student PC's will be shut down. Are you sure you want to continue?")
    If Me.ConfirmOperation(sMsg) Then
      Dim bSuccess As Boolean
      If Me.Model.ShutDownTarget.GetType Is MYWORKSTATION.GetType Then
        Dim oTarget As clsUser = DirectCast(Me.Model.ShutDownTarget, clsUser)
        If Not Me.IsTargetModelStudent(oTarget) Then Return
        If oTarget.MonitorView Then oTarget.MonitorView = False
        If oTarget.ThumbNailView Then oTarget.ThumbNailView = False
        bSuccess = MySTM.Shutdown(oTarget, CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_SHUTDOWN, chkSave.Checked)
      ElseIf Me.Model.ShutDownTarget.GetType Is APPMODEL.ActiveSession.GetType Then
        Dim oTarget As clsSession = DirectCast(Me.Model.ShutDownTarget, clsSession)
        If APPMODEL.ActiveSession.ThumbNailView Then APPMODEL.ActiveSession.ThumbNailView = False
        bSuccess = MySTM.Shutdown(oTarget, CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_SHUTDOWN, chkSave.Checked)
      Else
        If APPMODEL.ThumbNailView Then APPMODEL.ThumbNailView = False
        bSuccess = MySTM.Shutdown(CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_SHUTDOWN, chkSave.Checked)
      End If
      If bSuccess Then
        APPVIEW.AppStatusWrite(LOCAL.Text("SHUT_SHUTDOWN_DONE", "Shut down command has been sent succesfully"), True)
        APPMODEL.ShutDownTarget = Nothing
        Me.Close()
      Else
        APPVIEW.AppStatusWrite(LOCAL.Text("SHUT_SHUTDOWN_FAILED", "Sending Shut down command has failed"))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Closes without sending anything and without clearing ShutDownTarget.
  ''' </summary>
  Private Sub btnClose_ButtonMouseClick(sender As Object) Handles btnClose.ButtonMouseClick
    Me.Close()
  End Sub

End Class
