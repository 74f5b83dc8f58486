Option Explicit On
Option Strict On

Imports BrandPridelio.TutorCommon
Imports GuiComponents
Imports System.Environment
Imports Interop.WtsApiDotNet
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices


Partial Public Class frmAppView
    Inherits System.Windows.Forms.Form

#Region " Private members "

    ' Corridor label flashing / hooring

    ' Flag for Vista "query end" message detection

    Private Delegate Sub AlertAboutException_Delegate(ByVal show As Boolean)
    Private Delegate Sub WndProc_Delegate(ByRef m As System.Windows.Forms.Message)

#End Region

#Region " Mouse Event handlers "

    Private Sub pnlClassroom_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlClassroom.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

        m_bRectResizing = False

        If APPMODEL.IconAlignView Then
            ' Erases the last frame drawn by MouseMove before the icons are aligned.
            ControlPaint.DrawReversibleFrame(m_rectRubberBand, Color.Empty, FrameStyle.Dashed)
            If APPMODEL.StudentAlignmentMode <> AlignmentMode.MoveGroup Then
                ' Align selected student icons and then clear area selection; moving keeps the
                ' selection, whose icons are then dragged together
                Model.Controller.AlignSelectedStudentIcons()
                Model.StudentSelectionArea = New clsRectangleArea
            End If
        Else
            'Student selection done, select student(s) and clear area selection
            If Model.ActiveSession.StudentSelectionState = StudSelectionState.StudInSession Then
            ElseIf Model.ActiveSession.StudentSelectionState = StudSelectionState.StudInReceiverList Then
                ' Only in receiver-list state is the frame erased and the selection applied. In
                ' StudInSession state the release changes nothing.
                ControlPaint.DrawReversibleFrame(m_rectRubberBand, Color.Empty, FrameStyle.Dashed)
                Model.Controller.AssignSelectedStudentsToSession()
                Model.StudentSelectionArea = New clsRectangleArea
                If m_bStudShiftSelection Then
                    ' Clear selection after selecting students in in shift mode
                    Model.ActiveSession.StudentSelectionState = StudSelectionState.NotSelecting
                    m_bStudShiftSelection = False
                End If
                Model.StudentSelectionState = StudSelectionState.NotSelecting
            End If
        End If
    End Sub

    Private Sub pnlClassroom_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlClassroom.MouseMove

        ' Test that left button is down and resizing is enabled
        If Not (e.Button = Windows.Forms.MouseButtons.Left And m_bRectResizing) Then
            Exit Sub
        End If

        ' Get absolute size of included area
        Dim iAbsWidth As Integer
        Dim iAbsHeight As Integer
        ' Width and height are the current screen mouse position minus the anchor, so they go
        ' negative when dragging left or up. For example, anchor X 400 and mouse X 350 give a
        ' width of -50.
        iAbsWidth = MousePosition.X - m_rectRubberBand.X
        iAbsHeight = MousePosition.Y - m_rectRubberBand.Y

        Dim rectScreenArea As New clsRectangleArea
        Dim rectTmp As New clsRectangleArea

        ' Test that the mouse inside the classroom area
        If MousePosition.X < Me.Left + Model.ClassRoomBorders.Left Then
        ElseIf MousePosition.X > Me.Left + Model.ClassRoomBorders.Right Then
        ElseIf MousePosition.Y < Me.Top + Model.ClassRoomBorders.Top Then
        ElseIf MousePosition.Y > Me.Top + Model.ClassRoomBorders.Bottom Then
        Else
            ' DrawReversibleFrame inverts the screen, so drawing the old rectangle again erases
            ' it. The erase here and the redraw after resizing must stay paired, or stray dashed
            ' lines remain.
            ControlPaint.DrawReversibleFrame(m_rectRubberBand, Color.Empty, FrameStyle.Dashed)
            m_rectRubberBand.Size = New Size(iAbsWidth, iAbsHeight)

            'Adjust selection rectangle
            rectScreenArea.Left = CInt(m_rectRubberBand.Location.X - APPVIEW.Location.X - Model.ClassRoomBorders.Left)

            rectScreenArea.Right = CInt(m_rectRubberBand.Right - APPVIEW.Location.X - Model.ClassRoomBorders.Left)

            rectScreenArea.Top = m_rectRubberBand.Location.Y - APPVIEW.Location.Y - Model.ClassRoomBorders.Top + vscrollClassroom.Value
            rectScreenArea.Bottom = CInt(rectScreenArea.Top + m_rectRubberBand.Height)
            ' Normalised so that Left <= Right and Top <= Bottom whatever the drag direction.
            If rectScreenArea.Right < rectScreenArea.Left Then
                rectTmp.Left = rectScreenArea.Right
                rectTmp.Right = rectScreenArea.Left
            Else
                rectTmp.Left = rectScreenArea.Left
                rectTmp.Right = rectScreenArea.Right
            End If

            If rectScreenArea.Bottom < rectScreenArea.Top Then
                rectTmp.Top = rectScreenArea.Bottom
                rectTmp.Bottom = rectScreenArea.Top
            Else
                rectTmp.Top = rectScreenArea.Top
                rectTmp.Bottom = rectScreenArea.Bottom
            End If

            ' Set new selection area
            rectScreenArea = rectTmp
            Model.StudentSelectionArea = rectScreenArea

            ControlPaint.DrawReversibleFrame(m_rectRubberBand, Color.Black, FrameStyle.Dashed)
        End If
    End Sub

    Private Sub pnlClassroomBG_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlClassroomBG.Paint

        ' Rebuilt on every paint so the rounded region follows resizes. The radius of 10 must
        ' match the border path below.
        Dim oldRegion As Region = pnlClassroomBG.Region
        pnlClassroomBG.Region = CreateRoundedRegion(pnlClassroomBG.Size, 10)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()

        With e.Graphics
            Using borderPen As New Pen(Brushes.Gray, 3), borderPath As System.Drawing.Drawing2D.GraphicsPath = CreateRoundedGraphicsPath(pnlClassroomBG.Size, 10)
                .DrawPath(borderPen, borderPath)
            End Using
        End With
    End Sub

#End Region

#Region " Form handlers "

    ' We have to use old style event handler, because we need to capture specific window messages
    <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Static, so it keeps its value between calls for this form. It is set by wParam 1 and
        ' cleared by the next wParam 0, giving one Refresh per cycle.
        Static mbErased As Boolean

        ' Calls from another thread are posted back to the UI thread, and this call returns at
        ' once. The message is boxed into the argument array, so a Result set on that path does
        ' not reach the original sender.
        If Me.InvokeRequired Then
            Dim args() As Object = New Object() {m}
            BeginInvoke(New WndProc_Delegate(AddressOf WndProc), args)
            Exit Sub
        End If

        Try

            Select Case m.Msg
                Case 26
                    ' Returning early while minimized also skips MyBase.WndProc for this message.
                    If m.WParam.ToInt32() = 47 Then
                        ' Do NOT handle this window message when minimized
                        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
                        ' Check if Tutor is maximized, then make is maximized again
                        If Model.WinState = FormWindowState.Maximized Then
                            Me.AppResize(FormWindowState.Maximized, True)
                        End If
                    End If
                Case 5
                    If m.WParam.ToInt32() = 1 Then
                        ' Erase the background.
                        ' You can draw the image here.
                        mbErased = True
                    End If
                    If mbErased Then
                        If m.WParam.ToInt32() = 0 Then
                            ' All background is erased, just make 
                            ' regular drawing.
                            Me.Refresh()
                            mbErased = False
                        End If
                    End If

                Case 2644
                    APPLOG.WriteLine("Other instance requests this instance to 'Wake up' -> Bringing this instance to topmost")
                    If Me.WindowState = FormWindowState.Minimized Then
                        Me.WindowState = FormWindowState.Normal
                    Else
                        ' Switching TopMost on and then off brings the form to the front without
                        ' leaving it always on top.
                        Me.TopMost = True
                        Me.TopMost = False
                    End If

                Case Interop.WIN.WM_QUERYENDSESSION
                    APPLOG.WriteLine("-> WM_QUERYENDSESSION        m.LParam: " & m.LParam.ToInt64.ToString)
                    ' Result becomes nonzero, which tells Windows this window does not block
                    ' ending the session.
                    m_bVistaSystemShutdown = True
                    m.Result = New IntPtr(CType(IIf(m_bVistaSystemShutdown, 1, 0), Integer))

                Case Interop.WIN.WM_WTSSESSION_CHANGE
                    APPLOG.WriteLine("-> WM_WTSSESSION_CHANGE      WParam: " & m.WParam.ToInt32.ToString & "  LParam: " & m.LParam.ToInt32.ToString)
                    ' m.WParam.ToInt32 = one of the VAL__WTS_SESSION_STATE enumeration values (Interop.WIN.WTS_SESSION...)
                    Select Case m.WParam.ToInt32

                        ' Only session-change code 2 clears monitoring and closes the player.
                        ' Other codes are only logged.
                        Case 2
                            Model.MonitoredStudent = Nothing
                            APPMODEL.MonitoredUsers = Nothing
                            APPMODEL.AutomonitorView = False
                            If Not MySTM Is Nothing Then MySTM.PlayerClose()

                    End Select

            End Select

            ' An exception raised above jumps past this call, so that message then gets no default
            ' processing.
            MyBase.WndProc(m)

        Catch e As Exception
            ' We don't want to crash due new features added into windows / message changed / etc...
            ' Catch all errors here and do nothing...
        End Try
    End Sub

    ' This sub is made just to avoid useless code repeating
    Friend Sub SaveClassfileChanges(ByVal bAskChanges As Boolean)

        Dim eDialogResult As DialogResult

        ' Nothing is asked or saved unless the model reports changes.
        If Model.SaveClassfile Then
            If bAskChanges Then
                Me.TopMost = True
                APPLOG.WriteLine(" Changes in class configuration file -> Asking to save or not  ")
                eDialogResult = MessageBox.Show(LOCAL.Text("CLASS_FILE_SAVE_Q", "There has been changes in class configuration. Save before exiting?"), _
                                                BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                                MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Else
                ' No asking needed
                eDialogResult = Windows.Forms.DialogResult.Yes
            End If

            ' With bAskChanges False, this branch is always taken and the file is written without
            ' a question.
            If eDialogResult = Windows.Forms.DialogResult.Yes Then
                ' The form is hidden before the wait message, and it is not made visible again
                ' here.
                Me.Visible = False
                ShowWaitMessage(LOCAL.Text("CLASS_FILE_SAVING", "Saving class file, please wait..."), APPVIEW)
                ' When no class file type is defined, nothing is written. Only a successful write
                ' is logged.
                If Not Model.ClassFileType = ClassFileType.Unknown Then
                    ' Try to save class + write error message on failure

                    If WriteClassFile(Model.ClassFileName) Then
                        APPLOG.WriteLine(" Class configuration file saved")
                    End If
                End If
            Else
                APPLOG.WriteLine(" Class configuration file NOT saved")
            End If
        End If
    End Sub

#End Region

#Region " Other windows closed handlers "
    Private Sub m_fLogin_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_fLogin.Closed
        ' Disposed and set to Nothing, so the form is not reused after closing.
        Me.m_fLogin.Dispose()
        Me.m_fLogin = Nothing
        Me.BringToFront()
    End Sub

    ' Show exception log
    Private Sub lblException_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblException.Click

        ShowExceptionLog()

    End Sub

    ' System test window
    Private Sub SystemTestWindow_Closed(sender As Object, e As System.EventArgs) Handles SystemTestWindow.Closed
        ' Save current size + location if form is not minimized (it's current size/location is 0,0 and this is ot wanted)
        If SystemTestWindow.WindowState <> FormWindowState.Minimized Then
            m_sizeSystemTestWindow = SystemTestWindow.Size
            m_pSystemTestWindow = SystemTestWindow.Location
        End If

        SystemTestWindow = Nothing
    End Sub
#End Region

#Region " Corridor label flagging "

    Public Sub FlashCorridorLink(ByVal bStart As Boolean)
        If Not CorridorFlashCount.Equals(0) Then
            If bStart Then
                ' Start flashing
                m_iCorridorFlashCount = 0
                ' Tag 1 makes the immediate first tick turn the link red without waiting one
                ' interval.
                lnkCorridor.Tag = 1
                Me.tmrCorridorLabelFlasher_Tick(Nothing, Nothing)
                tmrCorridorLabelFlasher.Enabled = True
            Else
                ' Return original state
                tmrCorridorLabelFlasher.Enabled = False

                UpdateCorridorLinkForeColor()
            End If
        End If
    End Sub

    Public Sub RestoreCorridorLinkBG()
        Me.tmrCorridorLabelRestore.Enabled = True
    End Sub

    Public Sub UpdateCorridorLinkForeColor()
        ' Needs MySTM to be set; unlike WndProc, there is no Nothing check here.
        If MySTM.CorridorStudents.Count = 0 Then
            ' Corridor is empty
            lnkCorridor.ForeColor = Color.Black
            lnkCorridor.LinkColor = Color.Black
        Else
            ' Corridor is populated
            lnkCorridor.ForeColor = BRAND.THISBRAND_LINECOLOR
            lnkCorridor.LinkColor = BRAND.THISBRAND_LINECOLOR

        End If
    End Sub

    Private Sub tmrCorridorLabelFlasher_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCorridorLabelFlasher.Tick

        ' Do not flash the label in case application is shutting down
        If APPMODEL.ApplicationShuttingDown Then

            tmrCorridorLabelFlasher.Enabled = False
            Exit Sub

        End If

        m_iCorridorFlashCount += 1
        If CInt(lnkCorridor.Tag) = 0 Then
            ' Reset state
            lnkCorridor.LinkColor = BRAND.APPTEXT_COLOR

            lnkCorridor.Tag = 1
        Else
            ' Change state
            lnkCorridor.LinkColor = Color.Red
            lnkCorridor.Tag = 0
        End If

        ' Stopping goes through FlashCorridorLink(False), which also disables this timer.
        If m_iCorridorFlashCount >= CorridorFlashCount Then FlashCorridorLink(False)
    End Sub

    Private Sub tmrCorridorLabelRestore_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCorridorLabelRestore.Tick
        ' Disabled first so the restore runs once per RestoreCorridorLinkBG call.
        tmrCorridorLabelRestore.Enabled = False
        UpdateCorridorLinkForeColor()
        Me.BringToFront()
    End Sub

    Private Sub lnkCorridor_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCorridor.LinkClicked
        ' Return original state
        FlashCorridorLink(False)

        ' Show corridor + hide class room
        MySTM.CorridorHidden = False
    End Sub

#End Region

#Region " Check RunOnce entries if OS is Windows 8 "
Private Sub tmrRunOnceCheck_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRunOnceCheck.Tick

        tmrRunOnceCheck.Enabled = False

        If APPMODEL.OSVersion = WinOSVersion.Windows8x Then APPMODEL.Controller.CheckRunOnceExecutions()

    End Sub
#End Region

    ' Wait for 2000 ms before changing application status to ready
Private Sub tmrAppStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAppStatus.Tick
        tmrAppStatus.Enabled = False
        APPVIEW.AppStatusWrite(LOCAL.Text("INIT_READY", "Ready"))
    End Sub

    Private Sub tmrSTMInitilizeWatchDog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSTMInitWatchDog.Tick

        tmrSTMInitWatchDog.Enabled = False

        If MySTM.STMInitialized = False Then
            ' The timer interval is the timeout. If the first tick finds STM not initialised, the
            ' application shows the failure dialog and exits.
            APPLOG.WriteLine("Initializing STM failed <- Timeout occured  = STM did NOT initilize in: " & tmrSTMInitWatchDog.Interval.ToString & "ms")
            ShowSTMInitFailedDialogAndExit()
        End If

    End Sub

#Region " Register FULL session notifications for Vista + Win7"

    ' Register ALL session notifications by using this code
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)

        ' Registration is requested for major version 6 and up, or 5.1 and up. Version 5.0 never
        ' registers.
        If Environment.OSVersion.Version.Major >= 6 Then m_bWTSRegisterSessionNotificationRegistrated = True

        ' *****************************************************************
        ' Win 7 (6.1.0000 - 6.1.8200) RC , Windows Vista use 6.0.0
        ' Windows XP x64 is 5.2.0000 (shares same version number
        ' Windows XP is 5.1.2
        ' Windows 2000 is 5.0.0
        ' Windows 2003 is 5.2.3790 - it shares same version number as Windows XP 64bit
        ' *****************************************************************
        If Environment.OSVersion.Version.Major = 5 Then
            If Environment.OSVersion.Version.Minor >= 1 Then m_bWTSRegisterSessionNotificationRegistrated = True
        End If

        ' Runs each time a handle is created, so the registration is repeated whenever the handle
        ' is recreated.
        If m_bWTSRegisterSessionNotificationRegistrated Then
            ' Use DLL call to register all WM_WTSSESSION_CHANGE window messages
            WTSRegisterSessionNotification(Me.Handle, 0)
        End If

        MyBase.OnHandleCreated(e)

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Bits are ORed onto the base style, so styles set by the base class are kept.
            cp.Style = cp.Style Or &H20000 ' Add capability to minimize
            cp.Style = cp.Style Or &H10000
            cp.Style = cp.Style Or &H2000000
            cp.Style = cp.Style Or &H80000
            cp.Style = cp.Style Or &H8
            Return cp
        End Get
    End Property


#End Region

#Region " Form controls events & bindings"

    Private Sub fStudSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles fStudSettings.FormClosed
        ' Disposed and set to Nothing, so the form is not reused after closing.
        Me.fStudSettings.Dispose()
        Me.fStudSettings = Nothing
    End Sub

    'Do scrolling if vertical scrollbar is visible
    Private Sub pnlClassroom_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlClassroom.MouseWheel

        Dim iVScrollChangeStep As Integer
        ' For example, delta 120 with 3 scroll lines gives 120 * 3 / 20 = 18. Wheel up (positive
        ' delta) lowers Value.
        iVScrollChangeStep = CInt(e.Delta * SystemInformation.MouseWheelScrollLines / 20)

        ' Set new scroll value + make new calculation
        iVScrollChangeStep = vscrollClassroom.Value - iVScrollChangeStep

        ' Do not allow negative values
        If iVScrollChangeStep < vscrollClassroom.Minimum Then iVScrollChangeStep = 0

        ' Do not allow values exeeding maxscroll value
        If iVScrollChangeStep > vscrollClassroom.Maximum Then iVScrollChangeStep = vscrollClassroom.Maximum

        'Set new scroll value to scrollbar
        vscrollClassroom.Value = iVScrollChangeStep

        'Set new panel position
        pnlClassroom.Top = -vscrollClassroom.Value

    End Sub

    Private Sub notifyIconBind_BalloonTipClicked(sender As Object, e As EventArgs) Handles NotifyIconBind.BalloonTipClicked
        'Start activation wizard
        Dim vstSecurity As New VistaSecurity
        ' Runs the activation program elevated, with the /BIND argument.
        vstSecurity.StartProcessAsAdministrator(BRAND.LICENSEACTIVATION_EXE, "/BIND")
    End Sub

    ' Prevent balloon from being shown at the same time
    Private Sub notifyIconBind_BalloonTipClosed(sender As Object, e As EventArgs) Handles NotifyIconBind.BalloonTipClosed
        ' Locks on the list itself, so the list must be created before any balloon closes. Item 0
        ' is always the message being shown.
        SyncLock m_listNotifications
            If m_listNotifications.Count > 0 Then
                ' Remove displayed message from list
                m_listNotifications.RemoveAt(0)
            End If

            If m_listNotifications.Count > 0 Then
                ' Show next message on queu with small delay
                ShowBalloonTip(m_listNotifications(0), 30000)
            End If
        End SyncLock
    End Sub


#End Region

End Class
