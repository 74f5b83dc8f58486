Imports System.ComponentModel
Imports BrandPridelio.TutorCommon

''' <summary>
''' The main window's own handlers: its start and close, the File menu, the drawn title bar
''' with its minimise, maximise and close buttons, the resize handles and the classroom scroll.
''' </summary>
Partial Public Class frmAppView

#Region " Window "

    ''' <summary>
    ''' The window shows its title bar, resize handles and classroom; the model sizes it.
    ''' </summary>
    Private Sub frmAppView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = BRAND.THISAPPLICATION_NAME
        Me.BackColor = BRAND.APPBG_COLOR
        NotifyIconBind.Text = Strings.Left(BRAND.THISAPPLICATION_NAME, 63)
        picTitleStretch.Visible = True
        picResizeRight.Visible = True
        picResizeBottom.Visible = True
        picResizeCorner.Visible = True
        pnlClassroomBG.Visible = True
        picLeft.Visible = True
        picBottom.Visible = True
        picLogo.Visible = True
        ' The brand's logo lies on the title bar, where Ctrl+Alt+click opens the hidden menu.
        picLogo.Image = BRAND.CurrentBrand.AppLogoImage()
        Controls.SetChildIndex(picLogo, Controls.GetChildIndex(picTitleStretch))
        lblMainMenuFile.Visible = True
        lblMainMenuTools.Visible = True
        lblMainMenuHelp.Visible = True
        lblAppStatus.Visible = True
        lnkCorridor.Visible = True
    End Sub

    ''' <summary>
    ''' Closing the window from outside the application exits through the controller, which asks
    ''' about unsaved changes and closes the window itself.
    ''' </summary>
    Private Sub frmAppView_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        If Not APPMODEL.ApplicationShuttingDown Then
            e.Cancel = True
            APPMODEL.Controller.ExitApplication(True)
        End If
    End Sub

    ''' <summary>
    ''' Stores the window's placement for the next start.
    ''' </summary>
    Private Sub frmAppView_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        NotifyIconBind.Visible = False
        RegCURRENTUSER.AppWinState = If(APPMODEL.WinState = FormWindowState.Maximized, 1, 0)
        RegCURRENTUSER.AppSize = APPMODEL.Size
        RegCURRENTUSER.AppLocation = APPMODEL.Location
    End Sub

    Private Sub tmrAppStart_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAppStart.Tick
        tmrAppStart.Enabled = False
        Me.BringToFront()
    End Sub

    Private Sub tmrTutorPlayerWatchDog_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTutorPlayerWatchDog.Tick
        tmrTutorPlayerWatchDog.Enabled = False
        CloseWaitMessage()
    End Sub

    Private Sub pnlClassroomBG_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlClassroomBG.Resize
        AppResizeClassroomPanels(False)
    End Sub

    Private Sub vscrollClassroom_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles vscrollClassroom.Scroll
        pnlClassroom.Top = -e.NewValue
    End Sub

#End Region

#Region " Menu 'File' "

    Private Sub lblMainMenuFile_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblMainMenuFile.MouseDown
        Dim oPoint As New Point(-1, lblMainMenuFile.Top - 2)
        mnuClassSave.Enabled = APPMODEL.SaveClassfile
        ' The designer hides the class file's Open/Remove and Save as items.
        mnuClassSaveAs.Visible = True
        mnuClassOpen.Visible = True
        mnuOpenTutorPlayer.Visible = APPMODEL.TutorPlayerInstalled
        MainMenu_SetHilight(lblMainMenuFile)
        lblMainMenuFile.ContextMenu.Show(lblMainMenuFile, oPoint)
        m_RestoreMenuLabel = lblMainMenuFile
        tmrMenuRestore.Enabled = True
    End Sub

    ''' <summary>
    ''' A menu label is highlighted while the mouse is over it, and loses the highlight when the
    ''' mouse leaves it, unless its menu is open.
    ''' </summary>
    Private Sub MainMenuLabel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblMainMenuFile.MouseMove, lblMainMenuTools.MouseMove, lblMainMenuHelp.MouseMove
        MainMenu_SetHilight(CType(sender, Label))
    End Sub

    Private Sub MainMenuLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMainMenuFile.MouseLeave, lblMainMenuTools.MouseLeave, lblMainMenuHelp.MouseLeave
        If Not (tmrMenuRestore.Enabled AndAlso m_RestoreMenuLabel Is sender) Then
            MainMenu_RemoveHilight(CType(sender, Label))
        End If
    End Sub

    Private Sub mnuClassOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClassOpen.Click
        APPMODEL.Controller.ShowOpenClassWindow()
    End Sub

    ''' <summary>
    ''' A class that has no file yet is saved through the Save as dialog.
    ''' </summary>
    Private Sub mnuClassSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClassSave.Click
        If APPMODEL.ClassFileType = ClassFileType.Unknown Then
            APPMODEL.Controller.ShowSaveClassWindow()
        ElseIf WriteClassFile(APPMODEL.ClassFileName) Then
            APPMODEL.SaveClassfile = False
            AppStatusWrite(LOCAL.Text("CTF_STATUS_CLASS_SAVED", "Class file saved"), True)
        End If
    End Sub

    Private Sub mnuClassSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClassSaveAs.Click
        APPMODEL.Controller.ShowSaveClassWindow()
    End Sub

    Private Sub mnuOpenTutorPlayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenTutorPlayer.Click
        Dim sPlayer As String = APPMODEL.TutorPlayer
        If sPlayer.Length = 0 Then sPlayer = clsAppController.SelectTutorPlayer(sPlayer)
        If sPlayer.Length = 0 Then Return
        Try
            ShowWaitMessage(LOCAL.Text("ACT_OPENING_TUTORPLAYER", "Opening Tutor player, please wait..."))
            tmrTutorPlayerWatchDog.Interval = 2500
            tmrTutorPlayerWatchDog.Enabled = True
            Process.Start(sPlayer)
            APPLOG.WriteLine("Tutor player opened          " & sPlayer)
        Catch oEx As Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
            tmrTutorPlayerWatchDog.Enabled = False
            CloseWaitMessage()
            MessageBox.Show(LOCAL.Text("ACT_DLG_TUTOR_PLAYER_ERR", "Tutor player could not be opened") & vbNewLine & sPlayer & vbNewLine & vbNewLine & oEx.Message,
                            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the exercise report viewer, which saves its reports to the collection folder.
    ''' </summary>
    Private Sub mnuOpenExerciseReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenExerciseReport.Click
        Dim fReport As New ReportEngine.ReportForm(BRAND.THISAPPLICATION_NAME, APPMODEL.VersionText)
        fReport.DefaultSaveDirectory = APPMODEL.StudentFilesCollectionPath
        fReport.Owner = Me
        fReport.Show()
        fReport.StartEngine()
    End Sub

    Private Sub mnuSubRestart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSubRestart.Click
        APPMODEL.Controller.ExitApplication(True, "")
    End Sub

    ''' <summary>
    ''' Restarts with the tutor selection shown at the start.
    ''' </summary>
    Private Sub mnuRestartAndSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRestartAndSelect.Click
        Dim sTutor As String = APPMODEL.TutorPreference.Name
        If String.IsNullOrEmpty(sTutor) Then sTutor = BRAND.CMDLINE_ARG_SELECT_TUTOR
        APPMODEL.Controller.ExitApplication(True, sTutor)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        APPMODEL.Controller.ExitApplication(True)
    End Sub

#End Region

#Region " Title bar and resizing "

    ''' <summary>
    ''' The title bar and the logo move the window while the left button is held on them.
    ''' </summary>
    Private Sub TitleBar_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picTitleStretch.MouseDown, picLogo.MouseDown
        If e.Button = MouseButtons.Left Then m_pMoveOffset = New Point(Cursor.Position.X - Me.Left, Cursor.Position.Y - Me.Top)
    End Sub

    Private Sub TitleBar_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picTitleStretch.MouseMove, picLogo.MouseMove
        If e.Button = MouseButtons.Left AndAlso APPMODEL.WinState = FormWindowState.Normal Then
            Me.Location = New Point(Cursor.Position.X - m_pMoveOffset.X, Cursor.Position.Y - m_pMoveOffset.Y)
        End If
    End Sub

    Private Sub TitleBar_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picTitleStretch.MouseUp, picLogo.MouseUp
        m_pMoveOffset = Point.Empty
        If APPMODEL.WinState = FormWindowState.Normal Then APPMODEL.Location = Me.Location
    End Sub

    Private Sub picTitleStretch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTitleStretch.DoubleClick
        ToggleMaximized()
    End Sub

    ''' <summary>
    ''' The drawn title bar shows the window's title.
    ''' </summary>
    Private Sub picTitleStretch_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picTitleStretch.Paint
        Dim iLeft As Integer = If(picLogo.Visible, picLogo.Right + 10, 10)
        Dim rect As New Rectangle(iLeft, 0, Math.Max(0, picAppMinimize.Left - iLeft), picTitleStretch.Height)
        TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, rect, BRAND.APPTEXT_COLOR, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
    End Sub

    ''' <summary>
    ''' The window has no frame, so the model's layout maximises it to the screen and restores it.
    ''' </summary>
    Private Sub ToggleMaximized()
        AppResize(If(APPMODEL.WinState = FormWindowState.Maximized, FormWindowState.Normal, FormWindowState.Maximized), False)
    End Sub

    ''' <summary>
    ''' The minimise, maximise and close buttons light up under the mouse, darken while pressed,
    ''' and act when the button is released over them.
    ''' </summary>
    Private Sub AppButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAppClose.MouseEnter, picAppMaximize.MouseEnter, picAppMinimize.MouseEnter
        CType(sender, PictureBox).BackColor = BRAND.THISBRAND_LINECOLOR
    End Sub

    Private Sub AppButton_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picAppClose.MouseMove, picAppMaximize.MouseMove, picAppMinimize.MouseMove
        Dim pic As PictureBox = CType(sender, PictureBox)
        If e.Button = MouseButtons.None Then
            pic.BackColor = BRAND.THISBRAND_LINECOLOR
        Else
            pic.BackColor = If(pic.ClientRectangle.Contains(e.Location), SystemColors.ControlDark, Color.Transparent)
        End If
    End Sub

    Private Sub AppButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAppClose.MouseLeave, picAppMaximize.MouseLeave, picAppMinimize.MouseLeave
        CType(sender, PictureBox).BackColor = Color.Transparent
    End Sub

    Private Sub AppButton_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picAppClose.MouseDown, picAppMaximize.MouseDown, picAppMinimize.MouseDown
        If e.Button = MouseButtons.Left Then CType(sender, PictureBox).BackColor = SystemColors.ControlDark
    End Sub

    Private Sub AppButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picAppClose.MouseUp, picAppMaximize.MouseUp, picAppMinimize.MouseUp
        Dim pic As PictureBox = CType(sender, PictureBox)
        pic.BackColor = Color.Transparent
        If e.Button <> MouseButtons.Left OrElse Not pic.ClientRectangle.Contains(e.Location) Then Return
        If pic Is picAppClose Then
            APPMODEL.Controller.ExitApplication(True)
        ElseIf pic Is picAppMaximize Then
            ToggleMaximized()
        Else
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' The right edge, the bottom edge and the corner resize the window while the left button is
    ''' held on them; the window keeps its minimum size.
    ''' </summary>
    Private Sub ResizeHandle_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picResizeRight.MouseDown, picResizeBottom.MouseDown, picResizeCorner.MouseDown
        If e.Button = MouseButtons.Left Then m_pSizeOffset = New Point(Me.Width - Cursor.Position.X, Me.Height - Cursor.Position.Y)
    End Sub

    Private Sub ResizeHandle_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picResizeRight.MouseMove, picResizeBottom.MouseMove, picResizeCorner.MouseMove
        If e.Button <> MouseButtons.Left OrElse APPMODEL.WinState <> FormWindowState.Normal Then Return
        Dim iWidth As Integer = Me.Width
        Dim iHeight As Integer = Me.Height
        If sender IsNot picResizeBottom Then iWidth = Math.Max(AppMinSize.Width, Cursor.Position.X + m_pSizeOffset.X)
        If sender IsNot picResizeRight Then iHeight = Math.Max(AppMinSize.Height, Cursor.Position.Y + m_pSizeOffset.Y)
        Me.Size = New Size(iWidth, iHeight)
        AppResize(FormWindowState.Normal, True)
    End Sub

    Private Sub ResizeHandle_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picResizeRight.MouseUp, picResizeBottom.MouseUp, picResizeCorner.MouseUp
        If APPMODEL.WinState = FormWindowState.Normal Then APPMODEL.Size = Me.Size
        Me.Refresh()
    End Sub

#End Region

End Class
