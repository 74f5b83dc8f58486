' Shows one classroom student as a group of WinForms controls and keeps them in step with a
' clsUser model. The controls are a background picture holding the student and recorder icons, a
' position label and a name label, a second row of pair labels, and help, status, failure,
' chairman, call-order and message controls that are created only when needed. Model must be set
' before Initialize, because Initialize reads the model to build the controls and menus. After
' that, the model's events drive the updates, and several handlers pass themselves to the UI
' thread through APPVIEW.Invoke. Mouse handlers are shared by every sub-control, so a click on any
' part acts on the whole student and becomes a selection, monitoring, move or session change
' through APPMODEL and its controller. Dispose removes the controls from the classroom panel and
' closes the student's related views.
Option Strict On

Imports System.Threading
Imports BrandPridelio.TutorCommon
Imports System.Drawing.Drawing2D
Imports RoundTableLogic
Imports Pridelio.Licensing.ServerClientCommon
Imports System.Text
Imports STM.Objects
Imports ContentWindow2
Imports GUICommon

''' <summary>
''' Implements IDisposable because the controls it creates are added straight to the shared
''' classroom panel rather than to a container of their own, so Dispose must remove each of them
''' from that panel.
''' </summary>
Public Class clsStudentView
    Implements IDisposable

#Region " MEMBER VARIABLES "

    ''' <summary>
    ''' Root control, placed in the classroom panel. It hosts picStud, and picStud hosts
    ''' picRecorder, so moving picBG moves every icon. Its Location follows Model.Location.
    ''' </summary>
    Private WithEvents picBG As New PictureBox
    ''' <summary>
    ''' Autosizes to its image. StudentWidth, StudentHeight and the height of picBG are all derived
    ''' from its size.
    ''' </summary>
    Public WithEvents picStud As New PictureBox
    Private WithEvents picRecorder As New PictureBox
    ''' <summary>
    ''' The help, failure, status and chairman icons are created on demand and set back to Nothing
    ''' when hidden, so Nothing means the icon is not shown.
    ''' </summary>
    Private WithEvents picHelp As PictureBox
    Private WithEvents picFailure As PictureBox
    Private WithEvents picStatus As PictureBox
    Private WithEvents picChairman As PictureBox
    ''' <summary>
    ''' One ToolTip serves every control of this student. Its ToolTipTitle and ToolTipIcon apply to
    ''' all of them at once, which is why several methods overwrite the title.
    ''' </summary>
    Private WithEvents ttip As New ToolTip()
    ''' <summary>
    ''' The name and position editors exist only while an in-place edit is open. They are disposed
    ''' and set to Nothing on close.
    ''' </summary>
    Private WithEvents txtNameEdit As RichTextBox
    Private WithEvents txtPosEdit As RichTextBox
    Public WithEvents lblPos As New Label()
    Public WithEvents lblPairPos As New Label
    Public WithEvents lblName As New Label()
    Public WithEvents lblPairName As New Label
    ''' <summary>
    ''' Exists only while Model.MessageText is not Nothing. New messages are put above older ones in
    ''' the same box.
    ''' </summary>
    Private WithEvents rtbMessage As RichTextBox
    ''' <summary>
    ''' Shared context menu. It is assigned to picStud, lblName and lblPos, and to picFailure and
    ''' picChairman when those are created. Student_MouseDown recomputes its item states on each
    ''' right click.
    ''' </summary>
    Private mStud As New ContextMenu
    Private WithEvents mRemove As New MenuItem
    Private WithEvents mSendToCorridor As New MenuItem
    Private mEdit As New MenuItem
    Private WithEvents mEditName As New MenuItem
    Private WithEvents mEditPosition As New MenuItem
    Private WithEvents mChangeSession As New MenuItem
    Private WithEvents mLogInfo As New MenuItem
    Private WithEvents mWakeOnLan As New MenuItem
    Private mMessage As New ContextMenu
    Private WithEvents mMessageClose As New MenuItem
    Private WithEvents mMessageReply As New MenuItem
    Private mSes As New MenuItem
    ''' <summary>
    ''' Background colour that SetStudPicture applies to all four labels: the session colour in
    ''' thumbnail view, otherwise Transparent.
    ''' </summary>
    Private m_oNameBackColor As New Drawing.Color
    ''' <summary>
    ''' Set by ModelUserChanged. SetTooltipTitleToModelStudent reads it to choose the tooltip title
    ''' and icon.
    ''' </summary>
    Private m_bModelStudent As Boolean
    ''' <summary>
    ''' Floating frmStudent that CloneMe creates for drag and drop and for the corridor animation.
    ''' Each call to CloneMe replaces the reference.
    ''' </summary>
    Private fClone As frmStudent
    ''' <summary>
    ''' Guard set around the Enter-key close of an editor, so that the Leave event raised while the
    ''' editor is hidden does not close it a second time.
    ''' </summary>
    Private m_bHandlingInput As Boolean
    ''' <summary>
    ''' True from the start of a Shift-drag in Student_MouseDown until Student_MouseUp drops the
    ''' clone. While it is set, right clicks do not rebuild the menu state.
    ''' </summary>
    Private m_bDragStarted As Boolean
    ''' <summary>
    ''' Last state passed to SetRecPicture. Name, position and culture changes replay it to rebuild
    ''' the icon tooltip without changing the icon.
    ''' </summary>
    Private m_iCurUserPlayerStatus As Integer
    ''' <summary>
    ''' In move mode this holds the mouse position inside the icon at the press. In drag mode it
    ''' holds the clone's starting screen position.
    ''' </summary>
    Private m_pMoveOffset As Point
    ''' <summary>
    ''' Mouse position inside the icon when a drag started. It keeps the pointer at the same spot on
    ''' the clone while the clone moves.
    ''' </summary>
    Private m_pStudOffset As Point
    Private WithEvents m_oModel As clsUser
    ''' <summary>
    ''' Cleared by StartStudentPlayDetection, set when SetRecPicture receives state 3, and read by
    ''' DidStudentPlay.
    ''' </summary>
    Private m_bHasStudentPlayed As Boolean = False     'this flag is set by model student when an audio or video file has been played.
    ''' <summary>
    ''' Small red box next to picHelp that shows this student's place in the help-call order. It
    ''' exists only while help is requested.
    ''' </summary>
    Private m_StudentCallOrderTextBox As TextBox = Nothing
    Private m_iStudentCallOrder As Integer = 0
#End Region

#Region " METHODS "

#Region " PUBLIC METHODS "
    ''' <summary>
    ''' The initialize control method
    ''' </summary>
    Public Sub Initialize()
        'Set PictureBox properties to background image
        With picBG
            ' Starts off-screen and hidden. Its real size and Model.Location are applied near the
            ' end of Initialize, once picStud has autosized.
            .Name = "picBG"
            .Location = New Point(-200, 0)
            .Visible = False
        End With
        APPVIEW.pnlClassroom.Controls.Add(picBG)
        picBG.Parent = APPVIEW.pnlClassroom
        'Set picStud properties to the outlook like icon. Add mouse event handlers to handle right clicking
        'Add keyboard event handlers to handle the change of cursor.
        With picStud
            ' picStud is added to picBG at (1,1). This leaves a one-pixel border of picBG visible
            ' around it, which HighlightMultiStudent colours.
            picBG.Controls.Add(picStud)
            .Name = "picStud"
            .Left = 1
            .Top = 1
            .SizeMode = PictureBoxSizeMode.AutoSize
            .BackColor = picBG.BackColor
            ' Temporary session picture with index 0. SetStudPicture replaces it later in this
            ' method, based on the model's state.
            .Image = BRAND.GetStudSessionPicture(Model.ConnectionType, 0)
            .Visible = True
            .Parent = picBG
            .BringToFront()
        End With
        ' The same handlers are attached to picStud, picRecorder, lblPos and lblName, so mouse and
        ' key input on any of them is handled as input on the student.
        AddHandler picStud.MouseDown, AddressOf Student_MouseDown
        AddHandler picStud.MouseMove, AddressOf Student_MouseMove
        AddHandler picStud.MouseUp, AddressOf Student_MouseUp
        AddHandler picStud.MouseEnter, AddressOf Student_MouseEnter
        AddHandler picStud.MouseLeave, AddressOf Student_MouseLeave
        AddHandler picStud.PreviewKeyDown, AddressOf Student_PrviewKeyDown
        AddHandler picStud.KeyUp, AddressOf Student_KeyUp

        'Set picRecorder properties after the student properties. It supports in solving the black background problem.
        With picRecorder
            ' Child of picStud, not picBG, at offset (10,17). It stays over the student image and
            ' moves with it. It stays hidden until SetRecPicture runs for an accepted student.
            picStud.Controls.Add(picRecorder)
            .Parent = picStud
            .Name = "picRecorder"
            .Left = 10
            .Top = 17
            .SizeMode = PictureBoxSizeMode.AutoSize
            .BackColor = Drawing.Color.Transparent
            .Visible = False
            .Refresh()
        End With
        AddHandler picRecorder.MouseDown, AddressOf Student_MouseDown
        AddHandler picRecorder.MouseMove, AddressOf Student_MouseMove
        AddHandler picRecorder.MouseUp, AddressOf Student_MouseUp
        AddHandler picRecorder.MouseEnter, AddressOf Student_MouseEnter
        AddHandler picRecorder.MouseLeave, AddressOf Student_MouseLeave
        AddHandler picRecorder.PreviewKeyDown, AddressOf Student_PrviewKeyDown
        AddHandler picRecorder.KeyUp, AddressOf Student_KeyUp

        'Set properties of lblPos and add to Classroom Panel
        With lblPos
            APPVIEW.pnlClassroom.Controls.Add(lblPos)
            .Parent = APPVIEW.pnlClassroom
            .AutoSize = True
            ' This position is computed from the still off-screen picBG. Both labels are placed
            ' again once picBG has its real location.
            .Location = New Point(picBG.Left, picBG.Top + picBG.Height)
            .TextAlign = Drawing.ContentAlignment.MiddleLeft
            .BackColor = Drawing.Color.Transparent
            .Visible = True
            .Text = Model.ClassroomPos
            .BringToFront()
            .Refresh()
        End With
        ' lblPos and lblName use their own MouseDown handlers so that Alt+right click opens an
        ' in-place editor. Every other event goes to the shared student handlers.
        AddHandler lblPos.MouseDown, AddressOf Pos_MouseDown
        AddHandler lblPos.MouseMove, AddressOf Student_MouseMove
        AddHandler lblPos.MouseUp, AddressOf Student_MouseUp
        AddHandler lblPos.MouseEnter, AddressOf Student_MouseEnter
        AddHandler lblPos.MouseLeave, AddressOf Student_MouseLeave
        AddHandler lblPos.PreviewKeyDown, AddressOf Student_PrviewKeyDown
        AddHandler lblPos.KeyUp, AddressOf Student_KeyUp

        'Set properties of lblName and add to Classroom Panel
        With lblName
            APPVIEW.pnlClassroom.Controls.Add(lblName)
            .Parent = APPVIEW.pnlClassroom
            ' lblName sits right after the autosized lblPos, so its Left depends on the width of
            ' the position text. Each handler that changes that text moves lblName again.
            .Location = New Point(lblPos.Left + lblPos.Width, lblPos.Top)
            .AutoSize = True
            .TextAlign = Drawing.ContentAlignment.MiddleLeft
            .BackColor = Drawing.Color.Transparent
            .Visible = True
            .Text = Model.Name
            .BringToFront()
            .Refresh()
        End With
        AddHandler lblName.MouseDown, AddressOf Name_MouseDown
        AddHandler lblName.MouseMove, AddressOf Student_MouseMove
        AddHandler lblName.MouseUp, AddressOf Student_MouseUp
        AddHandler lblName.MouseEnter, AddressOf Student_MouseEnter
        AddHandler lblName.MouseLeave, AddressOf Student_MouseLeave
        AddHandler lblName.PreviewKeyDown, AddressOf Student_PrviewKeyDown
        AddHandler lblName.KeyUp, AddressOf Student_KeyUp

        'Set properties of lblPairPos and add to Classroom Panel
        With lblPairPos
            APPVIEW.pnlClassroom.Controls.Add(lblPairPos)
            .Parent = APPVIEW.pnlClassroom
            .AutoSize = True
            ' The pair labels form a second row under the position and name labels. They have no
            ' mouse handlers. Group, conference, role, test ID and lesson events fill them later.
            .Location = New Point(lblPos.Left, lblPos.Top + lblPos.Height)
            .TextAlign = Drawing.ContentAlignment.MiddleLeft
            .BackColor = Drawing.Color.Transparent
            .Text = ""
            .BringToFront()
            .Refresh()
        End With

        'Set properties of lblPairName and add to Classroom Panel
        With lblPairName
            APPVIEW.pnlClassroom.Controls.Add(lblPairName)
            .Parent = APPVIEW.pnlClassroom
            .Location = New Point(lblName.Left, lblName.Top + lblName.Height)
            .AutoSize = True
            .TextAlign = Drawing.ContentAlignment.MiddleLeft
            .BackColor = Drawing.Color.Transparent
            .Text = ""
            .BringToFront()
            .Refresh()
        End With

        'Create edit collection menu items
        With mEdit
            ' The name and position editors are reached through the Edit submenu, as well as
            ' through Alt+right click on the labels.
            .MenuItems.Add(mEditName)
            .MenuItems.Add(mEditPosition)
        End With

        'Create log menu item
        mLogInfo.Visible = False
        mLogInfo.Text = "Log student info"

        'Create remove menuitem
        mRemove.Enabled = Model.Accepted

        'Create wake on lan item
        mWakeOnLan.Visible = Not Model.Accepted

        'Create student context menu
        With mStud
            .MenuItems.Add(mWakeOnLan)
            .MenuItems.Add(mRemove)
            .MenuItems.Add(mSendToCorridor)
            .MenuItems.Add(mChangeSession)
            .MenuItems.Add(mEdit)
            .MenuItems.Add(mLogInfo)

            'Create session selection menuitems
            Dim iSesID As Integer = 0
            Dim mTempMnt As MenuItem
            Dim oSession As clsSession
            Do
                If APPMODEL.Sessions.ContainsKey(iSesID.ToString) Then
                    oSession = APPMODEL.Sessions(iSesID.ToString)
                    mTempMnt = New MenuItem
                    mTempMnt.Text = oSession.Label
                    ' When only one session is enabled, only the item whose loop ID equals
                    ' SingleSessionID is enabled. ModuleInfoChanged applies the same rule again
                    ' later.
                    If APPMODEL.AllSessionsEnabled Then
                        mTempMnt.Enabled = True
                    Else
                        mTempMnt.Enabled = (iSesID = APPMODEL.SingleSessionID)
                    End If
                    mTempMnt.Tag = oSession
                    mChangeSession.MenuItems.Add(mTempMnt)
                    AddHandler mTempMnt.Click, AddressOf mSesChange_Click
                End If
                iSesID += 1
            Loop While iSesID < 6
        End With

        'Create message menuitems
        With mMessage
            .MenuItems.Add(mMessageClose)
            .MenuItems.Add(mMessageReply)
        End With

        'Set the context menus of the components
        picStud.ContextMenu = mStud
        lblName.ContextMenu = mStud
        lblPos.ContextMenu = mStud

        With picBG
            .Refresh()
            ' picBG is as tall as the student icon plus two pixels and has a fixed width of 47.
            ' Location is set directly here, so the LocationChanged handler does not run for this
            ' first placement.
            .Height = picStud.Height + 2
            .Width = 47

            'Set location of new object
            .Location = Model.Location
            .Visible = True
        End With

        'Move the small labels to the starting positions
        lblPos.Location = New Point(picBG.Left, picBG.Top + picBG.Height)
        lblName.Location = New Point(lblPos.Left + lblPos.Width, lblPos.Top)

        'Load and set the student picture
        SetStudPicture()

        'Set the control texts to the current language
        CultureChanged()

        'enable tooltips from dimmed component
        ttip.ShowAlways = True

    End Sub

    ''' <summary>
    ''' Releases the control resources
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Standard dispose pattern. The object is not expected to need finalization afterwards.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only the disposing branch does work. Called with False, nothing is released.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Clear the background images collection
            picBG.Controls.Clear()

            'Dispose the component
            picStud.Dispose()
            picRecorder.Dispose()
            If Not picFailure Is Nothing Then picFailure.Dispose()
            If Not picChairman Is Nothing Then picChairman.Dispose()
            ' A clone can be left over from an unfinished drag or a failed animation, so it is
            ' disposed too.
            If Not fClone Is Nothing Then fClone.Dispose()

            'Remove controls
            With APPVIEW.pnlClassroom.Controls
                .Remove(picBG)
                picBG.Dispose()
                .Remove(lblPos)
                lblPos.Dispose()
                .Remove(lblName)
                lblName.Dispose()
                .Remove(lblPairName)
                lblPairName.Dispose()
                .Remove(lblPairPos)
                lblPairPos.Dispose()
            End With

            'Dispose of textboxes
            If txtNameEdit IsNot Nothing Then txtNameEdit.Dispose()
            If txtPosEdit IsNot Nothing Then txtPosEdit.Dispose()
            If rtbMessage IsNot Nothing Then rtbMessage.Dispose()

            'Dispose of menus
            mEditName.Dispose()
            mEditPosition.Dispose()
            mEdit.Dispose()
            mWakeOnLan.Dispose()
            mRemove.Dispose()
            mSendToCorridor.Dispose()
            mChangeSession.Dispose()
            mLogInfo.Dispose()
            mStud.Dispose()
            mMessageClose.Dispose()
            mMessageReply.Dispose()
            mMessage.Dispose()
            mSes.Dispose()

            ' Removes the feedback or license icon from the panel.
            Me.CreateStatusPicture(False, 0, Nothing)

            ' Runs last. It clears the monitor, thumbnail, help and message state on the model,
            ' which is still attached to this object.
            Me.CloseViews()
        End If
    End Sub

    ''' <summary>
    ''' Setting Model connects the WithEvents handlers of this class to the new clsUser. Initialize
    ''' and every handler read it, so it must be set first.
    ''' </summary>
    Public Property Model() As clsUser
        Get
            Return m_oModel
        End Get
        Set(ByVal value As clsUser)
            m_oModel = value
        End Set
    End Property

    ''' <summary>
    ''' Width of the student icon only. The drag and move code uses it to keep the icon inside the
    ''' panel.
    ''' </summary>
    Public ReadOnly Property StudentWidth() As Integer
        Get
            Return picStud.Width
        End Get
    End Property

    ''' <summary>
    ''' Height of the icon plus the name row and the pair row. The move code uses it as the icon's
    ''' full height when clamping Y.
    ''' </summary>
    Public ReadOnly Property StudentHeight() As Integer
        Get
            Return picStud.Height + lblName.Height + lblPairName.Height
        End Get
    End Property
#End Region

#Region " EVENT HANDLERS "
    ''' <summary>
    ''' May be raised on another thread. In that case it runs itself again on the UI thread through
    ''' APPVIEW.Invoke, which waits until that call finishes.
    ''' </summary>
    Private Sub m_oModel_STSInterpreterNumChanged(ByVal pos As Integer) Handles m_oModel.STSInterpreterNumChanged
        If APPVIEW.InvokeRequired Then
            APPVIEW.Invoke(New Action(Of Integer)(AddressOf m_oModel_STSInterpreterNumChanged), New Object() {pos})
            Return
        End If
        ' Zero clears the number. For example, pos 3 shows "3". Because lblPairPos autosizes,
        ' lblPairName is moved below to start right after it.
        If pos = 0 Then lblPairPos.Text = "" Else lblPairPos.Text = pos.ToString
        With lblPairPos
            .ForeColor = lblName.ForeColor
            ttip.SetToolTip(lblPairPos, LOCAL.Text("STUD_TTIP_STSROLE", "Student Conference role"))
            .BringToFront()
            .Refresh()
        End With
        With lblPairName
            ' Placed after the new width of lblPairPos, on the row under the name.
            .Location = New Point(lblPairPos.Left + lblPairPos.Width, lblName.Top + lblName.Height)
            .ForeColor = lblName.ForeColor
            ttip.SetToolTip(lblPairName, LOCAL.Text("STUD_TTIP_STSROLE", "Student Conference role"))
            .BringToFront()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Turns the role into a localized word shown on the pair row. Marshals to the UI thread the
    ''' same way as the interpreter-number handler.
    ''' </summary>
    Private Sub m_oModel_STSRoleChanged(ByVal role As InterpretingControl.Role) Handles m_oModel.STSRoleChanged
        If APPVIEW.InvokeRequired Then
            APPVIEW.Invoke(New Action(Of InterpretingControl.Role)(AddressOf m_oModel_STSRoleChanged), New Object() {role})
            Return
        End If
        Dim txt As String = ""
        Select Case role
            Case InterpretingControl.Role.Delegate
                txt = LOCAL.Text("STUD_TTIP_STSROLE_DELEGATE", "Delegate")
            Case InterpretingControl.Role.Interpreter
                txt = LOCAL.Text("STUD_TTIP_STSROLE_INTERPRETER", "Interpreter")
            Case InterpretingControl.Role.Observer
                txt = LOCAL.Text("STUD_TTIP_STSROLE_OBSERVER", "Observer")
            Case InterpretingControl.Role.None
                txt = ""
        End Select
        'change name if the session is conference for interpreters.
        If txt <> "" Then
            With lblPairName
                .Text = txt
                .Location = New Point(lblPairPos.Left + lblPairPos.Width, lblName.Top + lblName.Height)
                .ForeColor = lblName.ForeColor
                ttip.SetToolTip(lblPairName, LOCAL.Text("STUD_TTIP_STSROLE", "Student Conference role"))
                .Visible = True
                .BringToFront()
                .Refresh()
            End With
        Else
            With lblPairName
                .Text = txt
                .Location = New Point(lblPairPos.Left + lblPairPos.Width, lblName.Top + lblName.Height)
                .ForeColor = lblName.ForeColor
                ttip.SetToolTip(lblPairName, "")
                .Visible = False
                .Refresh()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Shows the test ID on the pair row, with a tooltip about the ID. It updates the controls
    ''' directly, so it must be raised on the UI thread.
    ''' </summary>
    Private Sub m_oModel_TestIDChanged(ByVal sID As String) Handles m_oModel.TestIDChanged
        With lblPairName
            .Text = sID
            .Location = New Point(lblPairPos.Left + lblPairPos.Width, lblName.Top + lblName.Height)
            .ForeColor = lblName.ForeColor
            ttip.SetToolTip(lblPairName, LOCAL.Text("STUD_TTIP_ID", "Student ID number"))
            .BringToFront()
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' Updates the position text and its tooltip. Because lblPos autosizes, lblName is moved to
    ''' follow the new width.
    ''' </summary>
    Private Sub m_oModel_ClassroomPosChanged(ByVal Position As String) Handles m_oModel.ClassroomPosChanged
        lblPos.Text = Position

        lblName.Left = lblPos.Left + lblPos.Width
        ttip.SetToolTip(lblPos, LOCAL.Text("STUD_TTIP_POS", "Position:") + " " + Position)
        ' Replays the last recorder state to rebuild the icon tooltip.
        Me.SetRecPicture(m_iCurUserPlayerStatus)
    End Sub

    ''' <summary>
    ''' On disconnect, resets the student's highlight, failure, group, conference, chairman,
    ''' recorder, feedback and status state. This is done before the views close.
    ''' </summary>
    Private Sub m_oModel_AcceptStatusChanged(ByVal Connected As Boolean) Handles m_oModel.AcceptStatusChanged

        If Connected = False Then
            'Reset the state of the disconnected student
            Model.Hilight = False
            Model.Failure = False
            Model.Group = Nothing
            Model.Conference = Nothing
            Me.SetChairmanInfo(False)
            Me.ShowFailurePicture(False)
            Me.SetRecPicture(-1)
            Me.SetFollowStatusPicture(0)
            Me.CreateStatusPicture(False, 0, Nothing)

            ' Monitoring of this student is cleared before CloseViews closes the monitor view on
            ' the model.
            If APPMODEL.MonitoredStudent Is Model Then APPMODEL.MonitoredStudent = Nothing
            Me.CloseViews()
            Model.Location = Model.Location    'move the image back to the corridor
        End If

        ' Runs on both connect and disconnect. For a student who is not accepted, it picks the
        ' unavailable picture and skips the rest.
        Me.SetStudPicture()
    End Sub
    ''' <summary>
    ''' Creates the call-order box once, to the right of and below picHelp, and reuses it
    ''' afterwards. picHelp must already exist. The box is placed only when created, so it stays put
    ''' if the student moves later.
    ''' </summary>
    Public Sub UpdateCallOrderText()
        If (m_StudentCallOrderTextBox Is Nothing) Then
            m_StudentCallOrderTextBox = New TextBox()
            With m_StudentCallOrderTextBox
                .Parent = APPVIEW.pnlClassroom
                .Width = 20
                .Height = 20
                .ForeColor = Color.Red
                .BackColor = .Parent.BackColor
                .TextAlign = HorizontalAlignment.Center
                .Left = picHelp.Right + 10
                .Top = picHelp.Top + 10
                .Enabled = False
                .BorderStyle = BorderStyle.FixedSingle
            End With
            APPVIEW.pnlClassroom.Controls.Add(m_StudentCallOrderTextBox)
        End If
        ' Other views call this when help requests are renumbered, so the text is always read from
        ' the model.
        m_StudentCallOrderTextBox.Text = Model.m_studentCallOrder.ToString()
        m_StudentCallOrderTextBox.Refresh()
        m_StudentCallOrderTextBox.BringToFront()
    End Sub
    ''' <summary>
    ''' Keeps help requests numbered in call order. For example, if A, B and C ask in turn, they get
    ''' 1, 2 and 3, and the count is 3. If B cancels, its number 2 is not the count, so C drops to 2
    ''' and the count becomes 2. If the last caller cancels, only the count drops.
    ''' </summary>
    Private Sub m_oModel_HelpStateChanged(ByVal State As Boolean) Handles m_oModel.HelpStateChanged
        If State = True Then
            If picHelp Is Nothing Then
                picHelp = New PictureBox()
                ttip.SetToolTip(picHelp, LOCAL.Text("STUD_TTIP_HELP", "Help needed"))
                With picHelp
                    .SizeMode = PictureBoxSizeMode.AutoSize
                    .Image = BRAND.ilstStudHelp.Images(0)
                    .Parent = APPVIEW.pnlClassroom
                    .BackColor = Drawing.Color.Transparent
                    .Left = Me.picBG.Left
                    ' The help icon sits just above picBG. It is clamped to the top edge when
                    ' there is no room.
                    If (Me.picBG.Top - .Height < 0) Then
                        .Top = 0
                    Else
                        .Top = Me.picBG.Top - .Height
                    End If
                End With
                AddHandler picHelp.MouseDown, AddressOf Student_MouseDown
                AddHandler picHelp.MouseMove, AddressOf Student_MouseMove
                AddHandler picHelp.MouseUp, AddressOf Student_MouseUp
                APPVIEW.pnlClassroom.Controls.Add(picHelp)
            End If
            picHelp.Refresh()
            picHelp.BringToFront()
            ' A number is given only when the student has none. A repeated help event, such as
            ' SetStudPicture raising it again, keeps the existing number.
            If Model.m_studentCallOrder = 0 Then
                ' Set student's call order 
                APPMODEL.StudentCallCount = APPMODEL.StudentCallCount + 1
                Model.m_studentCallOrder = APPMODEL.StudentCallCount

            End If
            UpdateCallOrderText()
            If APPMODEL.MonitoredStudent IsNot Nothing Then APPMODEL.MonitoredStudent.MonitorView_BringToFront()
            ' Flashes the taskbar button 8 times at 350 ms when the main window is not in the
            ' foreground.
            If Not IsForegroundWindow(APPVIEW.Handle) Then FlashTaskbar(APPVIEW.Handle, 8, 350)
        Else
            ' Compact help requests: Check if help is cancelled in the middle 
            If (Model.m_studentCallOrder <> APPMODEL.StudentCallCount) Then

                'Get the list of all users who ask help
                Dim listHelpUsers As System.Collections.Generic.SortedList(Of String, clsUser) = New SortedList(Of String, clsUser)()
                ' Takes the users from this student's session controller and shifts down those
                ' still asking for help with a later number.
                listHelpUsers = Model.Session.Controller.GetConnectedUsersInFixedOrder()
                If (listHelpUsers.Count > 0) Then
                    Dim user As clsUser
                    For Each user In listHelpUsers.Values
                        ' Each renumbered user's own view updates its call-order box.
                        If (user.HelpState = True And user.m_studentCallOrder > Model.m_studentCallOrder) Then
                            user.m_studentCallOrder = user.m_studentCallOrder - 1
                            user.View.UpdateCallOrderText()
                        End If
                    Next
                End If
            End If
            ' The count never goes below zero, even if help is cleared for a student who never got
            ' a number.
            APPMODEL.StudentCallCount = APPMODEL.StudentCallCount - 1
            If APPMODEL.StudentCallCount < 0 Then APPMODEL.StudentCallCount = 0
            If APPVIEW.pnlClassroom.Controls.Contains(m_StudentCallOrderTextBox) = True Then
                APPVIEW.pnlClassroom.Controls.Remove(m_StudentCallOrderTextBox)
            End If
            If Not m_StudentCallOrderTextBox Is Nothing Then
                m_StudentCallOrderTextBox.Visible = False
                m_StudentCallOrderTextBox.Dispose()
                m_StudentCallOrderTextBox = Nothing
            End If
            ' Reset to 0, so the next request gets a fresh number at the end of the queue.
            Model.m_studentCallOrder = 0
            If APPVIEW.pnlClassroom.Controls.Contains(picHelp) = True Then
                APPVIEW.pnlClassroom.Controls.Remove(picHelp)
            End If
            If Not picHelp Is Nothing Then
                picHelp.Visible = False
                picHelp.Dispose()
                picHelp = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' In realtime media selection, a highlighted student takes the active session's colour.
    ''' Icon-align view then overrides this with Aqua.
    ''' </summary>
    Private Sub m_oModel_HilightChanged() Handles m_oModel.HilightChanged
        'Hilight or remove highlightning depending on the model object's value.
        If Model.Hilight = True Then
            If APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.Realtime_Media Then
                lblName.BackColor = APPMODEL.ActiveSession.BackGroundColor
            End If
            If APPMODEL.IconAlignView = True Then lblName.BackColor = Drawing.Color.Aqua ' Selected icon color
        Else
            ' Without highlight, thumbnail view shows the session colour for accepted students.
            ' Every other case is Transparent.
            If Model.ThumbNailView = True Then
                If Model.Accepted Then
                    lblName.BackColor = Model.Session.BackGroundColor
                Else
                    lblName.BackColor = Drawing.Color.Transparent
                End If

            Else
                lblName.BackColor = Drawing.Color.Transparent
            End If
        End If

        ' All four labels copy lblName's colour so the student reads as one block.
        lblPos.BackColor = lblName.BackColor
        lblPairPos.BackColor = lblName.BackColor
        lblPairName.BackColor = lblName.BackColor

        lblName.Refresh()
        lblPos.Refresh()
        lblPairPos.Refresh()
        lblPairName.Refresh()
    End Sub

    ''' <summary>
    ''' Move to a specified location and if not a thumbnail move the small icons too
    ''' </summary>
    ''' <param name="loc"></param>
    ''' <remarks></remarks>
    Private Sub m_oModel_LocationChanged(ByVal loc As Point) Handles m_oModel.LocationChanged
        ' May be raised on another thread. In that case it runs itself again on the UI thread.
        If APPVIEW.InvokeRequired Then
            APPVIEW.Invoke(New Action(Of Point)(AddressOf m_oModel_LocationChanged), New Object() {loc})
            Return
        End If
        'Check if the location has actually been changed.
        'If the actual value is the same do nothing
        If (Not picBG.Location.Equals(loc)) Then picBG.Location = loc

        ' In thumbnail view the labels stay where they are, and only the icon and status picture
        ' move.
        If Not Model.ThumbNailView Then
            lblPos.Location = New Point(picBG.Left, picBG.Top + picBG.Height)
            lblName.Location = New Point(lblPos.Left + lblPos.Width, lblPos.Top)
            lblPairPos.Location = New Point(lblPos.Left, lblPos.Top + lblPos.Height)
            lblPairName.Location = New Point(lblPairPos.Left + lblPairPos.Width, (lblName.Top + lblName.Height))
        End If

        ' Uses the same offsets as CreateStatusPicture. For an accepted student it sits to the
        ' right of picBG, 10 px down. Otherwise it overlaps picBG's top-right corner, 14 px in and
        ' 2 px down.
        If picStatus IsNot Nothing Then
            If Model.Accepted Then
                picStatus.Top = picBG.Top + 10
                picStatus.Left = picBG.Left + picBG.Width
            Else
                picStatus.Top = picBG.Top + 2
                picStatus.Left = picBG.Left + picBG.Width - 14
            End If
            picStatus.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Nothing removes the message box. Any other text creates the box, or puts the newest text on
    ''' the first line above the older ones.
    ''' </summary>
    Private Sub m_oModel_MessageChanged() Handles m_oModel.MessageChanged
        Dim sTooltip As String
        'If the Model object's MessageText value is nothing then remove the message on the view.
        If Me.Model.MessageText Is Nothing Then
            'Remove the message from the controls collection
            If APPVIEW.pnlClassroom.Controls.Contains(rtbMessage) Then APPVIEW.pnlClassroom.Controls.Remove(rtbMessage)
            'Dispose of the control
            If rtbMessage IsNot Nothing Then
                rtbMessage.Visible = False
                rtbMessage.Dispose()
                rtbMessage = Nothing
            End If
        Else
            'Create a new message if message variable has been set to nothing
            If rtbMessage Is Nothing Then
                rtbMessage = New RichTextBox
                With rtbMessage
                    .Cursor = Cursors.Arrow
                    .BorderStyle = BorderStyle.FixedSingle
                    .Parent = APPVIEW.pnlClassroom
                    .BackColor = BRAND.CLASSROOM_BACK_COLOR
                    .Text = Me.Model.MessageText
                    .ScrollBars = RichTextBoxScrollBars.Both
                    .WordWrap = True
                    .Width = 100
                    .Cursor = Cursors.Arrow
                    .ContextMenu = mMessage
                End With
                APPVIEW.pnlClassroom.Controls.Add(rtbMessage)

                sTooltip = LOCAL.Text("STUD_TTIP_CLICKCLOSE", "Click to close or reply")
                ' The tooltip is set only when the box is created, so it names the student whose
                ' first message opened it.
                ttip.SetToolTip(rtbMessage, LOCAL.Text("STUD_TTIP_MESSAGE", "Message from student:") + " " + Model.Name + vbCrLf + sTooltip)
            Else
                'Create a new line in case of a second message
                rtbMessage.Text = Model.MessageText + vbCrLf + rtbMessage.Text
            End If
            'Set correct location and height of the message
            With rtbMessage
                ' The height depends on the length of all the shown text. For example, 12
                ' characters give 20 px, 20 characters give 40 px, and 45 characters give 60 px.
                If .Text.Length < 15 Then
                    .Height = 20
                ElseIf .Text.Length < 30 Then
                    .Height = 40
                Else
                    .Height = 60
                End If

                ' The box goes above the student. If there is no room above, it is aligned with
                ' the top of picBG and covers it.
                If (Me.picBG.Top - .Height < 0) Then
                    .Top = Me.picBG.Top
                Else
                    .Top = Me.picBG.Top - .Height
                End If


                ' Keeps the 100 px box inside the panel. For example, with a panel 800 wide and
                ' picBG.Left at 750, Left becomes 700.
                If (APPVIEW.pnlClassroom.Width - .Width < Me.picBG.Left) Then
                    .Left = APPVIEW.pnlClassroom.Width - .Width
                Else
                    .Left = Me.picBG.Left
                End If
            End With
            rtbMessage.BringToFront()
            rtbMessage.Refresh()
            'If the view is invisible flash the taskbar button
            If Not IsForegroundWindow(APPVIEW.Handle) Then FlashTaskbar(APPVIEW.Handle, 8, 350)
        End If
    End Sub

    ''' <summary>
    ''' Nothing clears the pair row. Otherwise it shows completed exercises over total, with Status
    ''' 2 counted as completed. For example, 3 of 5 shows "3\5" in the name colour, and 5 of 5 turns
    ''' green.
    ''' </summary>
    Private Sub m_oModel_LessonInfoChanged(ByRef LInfo As LessonInfo) Handles m_oModel.LessonInfoChanged
        If LInfo Is Nothing Then
            With lblPairName
                .Text = ""
                .ForeColor = lblName.ForeColor
                ttip.SetToolTip(lblPairName, "")
                .BringToFront()
                .Refresh()
            End With
        Else
            'Fill in PairName & PairPos labels' texts
            Dim Completed As Integer = 0
            For Each p_exerciseInfo As ContentWindow2.ExerciseInfo In LInfo.Exercises
                If p_exerciseInfo.Status = 2 Then Completed += 1
            Next

            With lblPairName
                .Text = Completed & "\" & LInfo.Exercises.Length
                .Location = New Point(lblPairPos.Left + lblPairPos.Width, lblName.Top + lblName.Height)
                .ForeColor = lblName.ForeColor
                If Completed = LInfo.Exercises.Length Then .ForeColor = Drawing.Color.Green
                ttip.SetToolTip(lblPairName, LOCAL.Text("STUD_TTIP_EXERCISEPROGRESS", "Student exercise progress"))
                .BringToFront()
                .Refresh()
            End With
        End If
    End Sub

    ''' <summary>
    ''' In activity type 22, an interpreter in a started session gets the STM interpreter-language
    ''' value added after the name. Without that value, only the name is shown.
    ''' </summary>
    Private Sub m_oModel_NameChanged(ByVal Name As String) Handles m_oModel.NameChanged
        'Set student names and tooltips
        lblName.Left = lblPos.Left + lblPos.Width
        lblName.Text = Name
        If m_oModel.Session.ActivityType = 22 Then
            If m_oModel.STSRole = InterpretingControl.Role.Interpreter AndAlso m_oModel.Session.State = Enums.SessionStates.Started Then
                Dim temp As Object = m_oModel.GetSTMProperty("STS/InterpreterLanquage")
                If (temp IsNot Nothing) Then
                    lblName.Text = Name & " " & CStr(temp)
                End If
            End If
        End If
        ' The tooltips use the plain name, without the language value.
        With ttip
            .SetToolTip(lblName, LOCAL.Text("STUD_TTIP_NAME", "Name:") + " " + Name)
            .SetToolTip(lblPos, LOCAL.Text("STUD_TTIP_POS", "Position:") + " " + Model.ClassroomPos)
        End With
        Me.SetRecPicture(m_iCurUserPlayerStatus)
    End Sub

    ''' <summary>
    ''' Uses the same rule as NameChanged. When the conditions fail, the label goes back to the
    ''' plain name. When the property is missing, the label is left as it was.
    ''' </summary>
    Private Sub m_oModel_STSLanguageChanged(ByVal Language As String) Handles m_oModel.STSLanguageChanged
        lblName.Left = lblPos.Left + lblPos.Width
        If m_oModel.Session.ActivityType = 22 AndAlso m_oModel.STSRole = InterpretingControl.Role.Interpreter AndAlso m_oModel.Session.State = Enums.SessionStates.Started Then
            Dim temp As Object = m_oModel.GetSTMProperty("STS/InterpreterLanquage")
            If (temp IsNot Nothing) Then
                lblName.Text = m_oModel.Name & " " & CStr(temp)
            End If
        Else
            lblName.Text = m_oModel.Name
        End If
        With ttip
            .SetToolTip(lblName, LOCAL.Text("STUD_TTIP_NAME", "Name:") + " " + m_oModel.Name)
            .SetToolTip(lblPos, LOCAL.Text("STUD_TTIP_POS", "Position:") + " " + Model.ClassroomPos)
        End With
        Me.SetRecPicture(m_iCurUserPlayerStatus)
    End Sub

    ''' <summary>
    ''' The session picture and colour depend on the session, so the icon is chosen again.
    ''' </summary>
    Private Sub m_oModel_SessionChanged() Handles m_oModel.SessionChanged
        'Set the student picture to the commonly selected picture.
        Me.SetStudPicture()
    End Sub

    Private Sub m_oModel_GroupChanged(ByVal oGroup As clsGroup) Handles m_oModel.GroupChanged
        'Set Group info
        Me.SetGroupInfo(oGroup)
    End Sub

    Private Sub m_oModel_ConferenceChanged(ByVal conf As Conference) Handles m_oModel.ConferenceChanged
        ' SetGroupInfo tells a conference from a clsGroup by its type.
        SetGroupInfo(conf)
    End Sub

    ''' <summary>
    ''' Reads Model.LicenseResult rather than the event argument. A failure shows status image 2
    ''' with a no-license tooltip. This uses the same picStatus as the feedback icons, so one
    ''' replaces the other.
    ''' </summary>
    Private Sub m_oModel_StudentLicenseStateChanged(ByVal iState As Pridelio.Licensing.ServerClientCommon.Result) Handles m_oModel.StudentLicenseStateChanged
        'Opens a failure message for the user.
        If Model.LicenseResult = Result.Succesful Then
            Me.CreateStatusPicture(False, 0, Nothing)
        Else
            Me.CreateStatusPicture(True, 2, LOCAL.Text("STUD_TTIP_NO_LIC", "No license available for this student"))
        End If
    End Sub

    Private Sub m_oModel_ChairmanStateChanged(ByVal bState As Boolean) Handles m_oModel.ChairmanStateChanged
        'Set chairman info
        Me.SetChairmanInfo(bState)
    End Sub

    ''' <summary>
    ''' Shared by all sub-controls, so sender can be any of them. The e.X and e.Y values are
    ''' relative to that sender.
    ''' </summary>
    Public Sub Student_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim bShowRemove As Boolean
        Dim oSes As clsSession
        'Left click selects the student for the current selection state of the session.
        'Shift + left click starts moving the student, Ctrl + Shift + left click moves the icon.
        'Left click without modifiers clears the help request and opens the student monitor.
        'Right click builds the student context menu.
        Dim bEnabled As Boolean = True
        ' Moving focus to the panel raises Leave on an open editor, which commits or discards the
        ' edit before this click is handled.
        If txtNameEdit IsNot Nothing Then APPVIEW.pnlClassroom.Focus()
        If txtPosEdit IsNot Nothing Then APPVIEW.pnlClassroom.Focus()
        ' In icon-align view, a left press only records the press point and raises the icon. No
        ' selection, monitoring or menu update happens.
        If APPMODEL.IconAlignView = True Then
            If e.Button = MouseButtons.Left Then
                m_pMoveOffset.X = e.X
                m_pMoveOffset.Y = e.Y
                picBG.BringToFront()
            End If
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            'Left mouse click
            If APPMODEL.StudentSelectionState <> StudSelectionState.Idle Then
                If APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.Realtime_Media AndAlso (Model.Session.State = Enums.SessionStates.Started Or Model.Session.State = Enums.SessionStates.Paused) Then

                ElseIf Model.is_screen_receiver() Then
                    'When model students is screen transfer receiver, we cannot start conferece with him.
                    'do nothing
                Else

                    APPMODEL.SelectedStudent = Model
                End If
            Else
                'Student selection state is idle
                If Model.Session.ActivityType = 22 AndAlso Model.Session.StudentSelectionState <> StudSelectionState.Idle Then
                    Model.Session.SelectedStudent = Model
                ElseIf Model.Accepted AndAlso (Model.Session.StudentSelectionState <> StudSelectionState.Idle) Then
                    Model.Session.SelectedStudent = Model
                ElseIf Model.Accepted AndAlso (APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.File_Media Or APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.Audio_Conference) Then
                    Model.Session.SelectedStudent = Model
                ElseIf APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.Idle Then
                    'Give the right command corresponding to the current key down(s)
                    If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                        'Close the student monitor
                        If APPMODEL.MonitoredStudent IsNot Nothing Then
                            APPMODEL.MonitoredStudent = Nothing
                        End If
                        'Close the text message when single clicking the picture icon
                        If Model.Message IsNot Nothing Then
                            CloseMessage()
                        End If
                        ' Ctrl+Shift only records the press point. Student_MouseMove then moves
                        ' the icon by the mouse offset.
                        If (Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then
                            'Save the offset for moving the student icon
                            m_pMoveOffset.X = e.X
                            m_pMoveOffset.Y = e.Y
                            picBG.BringToFront()
                        ElseIf Model.Session.State = Enums.SessionStates.Started Or Model.Session.State = Enums.SessionStates.Paused Then
                            'Students of a started or paused session are not dragged
                        ElseIf APPMODEL.AllSessionsEnabled Then
                            'When all session is enable, user can drag a student from corridor to a session view.
                            m_bDragStarted = True
                            'Create a temporary clone for the student image which can be dragged between views
                            CloneMe(50)
                            fClone.Left = Control.MousePosition.X
                            fClone.Top = Control.MousePosition.Y
                            fClone.Refresh()
                            'Save the drag start location
                            m_pStudOffset.X = e.X
                            m_pStudOffset.Y = e.Y
                            m_pMoveOffset.X = fClone.Left
                            m_pMoveOffset.Y = fClone.Top
                        End If
                    Else
                        'Clear the help request of the student
                        If Model.HelpState Then
                            ' Help is cleared on the model directly only for students who are not
                            ' accepted. For accepted students it is cleared through the STM
                            ' property.
                            If Not Model.Accepted Then
                                Model.HelpState = False
                            Else
                                Model.SetSTMProperty("help_status", False, True, False)
                            End If
                        End If
                        ' Saves whether Ctrl was held, before the monitor may be opened.
                        Model.CTRLKeyPressed = ((Control.ModifierKeys And Keys.Control) = Keys.Control)
                        'Open the student monitor if it is not open already
                        If Not (Model.MonitorView Or Not Model.Accepted) AndAlso APPMODEL.MonitoredStudent IsNot Model Then
                            APPMODEL.MonitoredStudent = Model
                        End If
                    End If
                End If
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            'Right mouse click. Build the context menu for the mouse location
            If Not m_bDragStarted Then
                'Set wake item visibility
                mWakeOnLan.Visible = Not Model.Accepted

                ' A student can be moved or removed only while their session is PlayerOnly or
                ' Prepared.
                If Model.Session.State = Enums.SessionStates.PlayerOnly Or Model.Session.State = Enums.SessionStates.Prepared Then

                    'Enable to show change session menu
                    mChangeSession.Enabled = True

                    Dim mTempItem As MenuItem
                    For Each mTempItem In mChangeSession.MenuItems
                        ' Each item's Tag is the clsSession set in Initialize. Target sessions
                        ' that have started stay listed but are disabled, with a marker added.
                        oSes = CType(mTempItem.Tag, clsSession)
                        'Enable only the sessions into which the student can be moved
                        If oSes.State = Enums.SessionStates.Prepared Or oSes.State = Enums.SessionStates.PlayerOnly Then
                            mTempItem.Enabled = True
                            mTempItem.Text = oSes.Label + "   " + oSes.Activity.Name
                        Else
                            mTempItem.Enabled = False
                            mTempItem.Text = oSes.Label + "   " + oSes.Activity.Name + "  " + LOCAL.Text("STUD_MNU_ACTSTARTED", "(Activity started)")
                        End If
                    Next
                    mRemove.Enabled = True
                    ' bEnabled is always True here, so Send to corridor depends on Accepted and on
                    ' APPMODEL.Connected.
                    mSendToCorridor.Enabled = bEnabled And Model.Accepted And APPMODEL.Connected
                Else
                    mChangeSession.Enabled = False
                    mRemove.Enabled = False
                    mSendToCorridor.Enabled = False
                End If

                ' Only Ctrl+right click shows the log item. Otherwise bShowRemove keeps its
                ' default of False.
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    bShowRemove = True
                End If
                mLogInfo.Visible = bShowRemove
            End If
        End If
    End Sub

    ''' <summary>
    ''' When Ctrl is released during multiselect, the cursor goes back from the dual-select form to
    ''' the single-select form. Interpreters get the remove variant.
    ''' </summary>
    Public Sub Student_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        'Change the mouse cursor back to normal if the Ctrl release action was not handled in the mainwindow
        If e.KeyCode = Keys.ControlKey Then
            Select Case Model.Session.StudentSelectionState
                Case StudSelectionState.Multiselect
                    'if Student is not interpreter, and interpreter we set another cursor.
                    If Model.STSRole <> InterpretingControl.Role.Interpreter Then
                        ' The cursors are embedded resources found relative to this class's type.
                        picBG.Cursor = New System.Windows.Forms.Cursor(Me.GetType, "Select.cur")
                    Else
                        picBG.Cursor = New System.Windows.Forms.Cursor(Me.GetType, "SelectRem.cur")
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Setting IsInputKey makes the control treat Ctrl as input, so the matching KeyUp reaches
    ''' Student_KeyUp. This is only done during multiselect.
    ''' </summary>
    Public Sub Student_PrviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        If e.Control Then
            Select Case Model.Session.StudentSelectionState
                Case StudSelectionState.Multiselect
                    'if Student is not interpreter, and interpreter we set another cursor.
                    If Model.STSRole <> InterpretingControl.Role.Interpreter Then
                        picBG.Cursor = New System.Windows.Forms.Cursor(Me.GetType, "DualSelect.cur")
                    Else
                        picBG.Cursor = New System.Windows.Forms.Cursor(Me.GetType, "DualSelectRem.cur")
                    End If
                    e.IsInputKey = True
            End Select
        End If
    End Sub
    Public Sub Student_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim pLocation As Point
        Dim pTempLocation As Point
        Dim pDragPoint As Point

        'Handle movement in icon align view
        If APPMODEL.IconAlignView = True Then
            ' Hovering in icon-align view shows the move cursor and turns tooltips off until
            ' normal hover turns them back on.
            If e.Button = Windows.Forms.MouseButtons.None Then
                picBG.Cursor = New Cursor(Me.GetType, "lmove.cur")
                ttip.Active = False
                Exit Sub
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                'Handle movement if allowed by current class state
                If Model.Hilight Then
                    'Dragging when icon is selected.
                    pDragPoint.X = e.X - m_pMoveOffset.X
                    pDragPoint.Y = e.Y - m_pMoveOffset.Y
                    APPMODEL.Controller.MoveSelectedStudentIcons(pDragPoint)
                ElseIf Model.Hilight = False Then
                    'Set the new location for the student picture
                    'Check that the new location is not outside the corridor panel
                    pLocation.X = picBG.Left + e.X - m_pMoveOffset.X
                    pLocation.Y = picBG.Top + e.Y - m_pMoveOffset.Y
                    If pLocation.X < BRAND.CLASSROOM_BORDERLINE_WIDTH Then
                        'Keep mouse X inside classroom
                        pLocation.X = BRAND.CLASSROOM_BORDERLINE_WIDTH
                    End If
                    If pLocation.X > APPVIEW.pnlClassroom.Width - StudentWidth Then
                        'keep mouse x inside classroom
                        pLocation.X = APPVIEW.pnlClassroom.Width - StudentWidth
                    End If
                    If pLocation.Y < 0 Then pLocation.Y = 0
                    If pLocation.Y > (APPVIEW.pnlClassroom.Height - StudentHeight - 3) Then pLocation.Y = APPVIEW.pnlClassroom.Height - StudentHeight - 3
                    ' After clamping, this check fails only when the panel is too small for both
                    ' clamps to hold. In that case the icon does not move.
                    If pLocation.X >= BRAND.CLASSROOM_BORDERLINE_WIDTH And pLocation.X <= APPVIEW.pnlClassroom.Width - StudentWidth And pLocation.Y >= 0 And pLocation.Y <= APPVIEW.pnlClassroom.Height - StudentHeight - 3 Then
                        If Not Model.Location.Equals(pLocation) Then Model.Location = pLocation
                    End If
                End If
                ' The class file is marked changed for every left-button move in this view, even
                ' when the position did not change.
                APPMODEL.SaveClassfile = True
                Exit Sub
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                'Move the label just like dragging from session to session
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    ' Moving with Ctrl+Shift uses the same clamping as icon-align view and marks
                    ' the class file as changed.
                    pLocation.X = picBG.Left + e.X - m_pMoveOffset.X
                    pLocation.Y = picBG.Top + e.Y - m_pMoveOffset.Y
                    'Keep mouse x inside corridor
                    If pLocation.X < BRAND.CLASSROOM_BORDERLINE_WIDTH Then pLocation.X = BRAND.CLASSROOM_BORDERLINE_WIDTH
                    If pLocation.X > APPVIEW.pnlClassroom.Width - StudentWidth + 20 Then pLocation.X = APPVIEW.pnlClassroom.Width - StudentWidth
                    'keep mouse y inside corridor
                    If pLocation.Y < 0 Then pLocation.Y = 0
                    If pLocation.Y > APPVIEW.pnlClassroom.Height - StudentHeight - 3 Then pLocation.Y = APPVIEW.pnlClassroom.Height - StudentHeight - 3
                    If pLocation.X >= BRAND.CLASSROOM_BORDERLINE_WIDTH And pLocation.X <= APPVIEW.pnlClassroom.Width - StudentWidth And pLocation.Y >= 0 And pLocation.Y <= APPVIEW.pnlClassroom.Height - StudentHeight - 3 Then
                        Model.Location = pLocation
                        APPMODEL.SaveClassfile = True
                    End If
                ElseIf m_bDragStarted AndAlso fClone IsNot Nothing Then
                    'Move the label to different location in session. (Drag & drop process)
                    'Calculate the new location
                    pTempLocation.X = m_pMoveOffset.X + (Control.MousePosition.X - m_pMoveOffset.X) - m_pStudOffset.X
                    pTempLocation.Y = m_pMoveOffset.Y + (Control.MousePosition.Y - m_pMoveOffset.Y) - m_pStudOffset.Y
                    'Avoid moving outside and on the top of the session area
                    If pTempLocation.X >= APPVIEW.Location.X And pTempLocation.X <= APPVIEW.Location.X + APPVIEW.Size.Width - StudentWidth And pTempLocation.Y >= APPVIEW.Location.Y + APPMODEL.ClassRoomBorders.Top And pTempLocation.Y <= APPVIEW.Location.Y + APPVIEW.Size.Height - StudentHeight Then
                        'Finally set the label to new location and send the event to the tabview
                        fClone.Location = pTempLocation
                        'Calculate student location including the pointer position in the icon picture
                        pTempLocation.X = CInt(fClone.Location.X - (StudentWidth / 2))
                        pTempLocation.Y = CInt(fClone.Location.Y - (StudentHeight / 2))
                        APPVIEW.SesTabView.StudentDragOver(pTempLocation)
                    End If
                End If
            End If
        End If


        ' With no button pressed, the hover cursor shows what a click would do. Shift gives the
        ' move or drag cursors. Otherwise the cursor depends on the student's session selection
        ' state.
        If e.Button = Windows.Forms.MouseButtons.None Then
            'Show the neccessary cursor and tooltip
            If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    picBG.Cursor = New Cursor(Me.GetType, "lmove.cur")
                ElseIf APPMODEL.AllSessionsEnabled Then
                    picBG.Cursor = New Cursor(Me.GetType, "Select.cur")
                End If
                ttip.Active = True
            Else
                Select Case Model.Session.StudentSelectionState
                    Case StudSelectionState.Idle
                        'Deny adding when the active session is in IM selection
                        If APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.IM Then
                            ' When the active session is in IM selection, students in idle
                            ' sessions show a denied cursor.
                            picBG.Cursor = New Cursor(Me.GetType, "AddDenied.ico")
                            ttip.Active = False
                        Else
                            picBG.Cursor = Cursors.Default
                            ttip.Active = True
                        End If
                    Case StudSelectionState.Multiselect
                        'If Student is not interpreter, show the select cursor
                        If DirectCast(Model, clsUser).STSRole <> InterpretingControl.Role.Interpreter Then
                            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                                picBG.Cursor = New Cursor(Me.GetType, "DualSelect.cur")
                            Else
                                picBG.Cursor = New Cursor(Me.GetType, "Select.cur")
                            End If
                        Else
                            'If Student is interpreter, show the remove cursor
                            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                                picBG.Cursor = New Cursor(Me.GetType, "DualSelectRem.cur")
                            Else
                                picBG.Cursor = New Cursor(Me.GetType, "SelectRem.cur")
                            End If
                        End If
                    Case StudSelectionState.Audio_Media
                        'Set the add student icon when audio message is being sent
                        If DirectCast(Model, clsUser).STSRole <> InterpretingControl.Role.Delegate Then
                            picBG.Cursor = New Cursor(Me.GetType, "MicAdd3.ico")
                        Else
                            picBG.Cursor = New Cursor(Me.GetType, "MicRem3.ico")
                        End If
                    Case StudSelectionState.Realtime_Media
                        If Model.Session.State = Enums.SessionStates.Started Or Model.Session.State = Enums.SessionStates.Paused Then
                            picBG.Cursor = New Cursor(Me.GetType, "AddDenied.ico")
                            ttip.Active = False
                        Else
                            picBG.Cursor = New Cursor(Me.GetType, "Select.cur")
                            ttip.Active = False
                        End If
                    Case StudSelectionState.IM
                        ' An IM selection running at application level blocks only screen
                        ' receivers. A session-level one allows only students of the active
                        ' session.
                        If APPMODEL.StudentSelectionState = StudSelectionState.IM Then
                            If Model.is_screen_receiver() Then
                                picBG.Cursor = New Cursor(Me.GetType, "AddDenied.ico")
                                ttip.Active = False
                            Else
                                picBG.Cursor = New Cursor(Me.GetType, "Select.cur")
                                ttip.Active = False
                            End If
                        ElseIf Model.Session.ID = APPMODEL.ActiveSession.ID Then
                            picBG.Cursor = New Cursor(Me.GetType, "Select.cur")
                            ttip.Active = False
                        Else
                            picBG.Cursor = New Cursor(Me.GetType, "AddDenied.ico")
                        End If
                    Case StudSelectionState.Audio_Conference
                        'Only members of the conference in the active session can be selected
                        If Model.Session.ID = APPMODEL.ActiveSession.ID And Model.Accepted = True And Model.Conference IsNot Nothing Then
                            picBG.Cursor = New Cursor(Me.GetType, "MicAdd3.ico")
                            ttip.Active = False
                        Else
                            picBG.Cursor = New Cursor(Me.GetType, "MicDeny.ico")
                            ttip.Active = False
                        End If
                    Case Else
                        picBG.Cursor = New Cursor(Me.GetType, "Select.cur")
                        ttip.Active = False
                End Select
            End If
        End If

    End Sub

    Public Sub Student_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim pLocation As Point
        Dim vHighLighted As clsRectangleArea
        Dim sNewSesID As String

        ' Releasing a highlighted icon in icon-align view resets the selection area to a new empty
        ' rectangle.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso APPMODEL.IconAlignView = True Then
            If Model.Hilight = True Then
                'Reset the student selection area
                vHighLighted = New clsRectangleArea
                APPMODEL.StudentSelectionArea = vHighLighted
            End If
        ElseIf m_bDragStarted AndAlso fClone IsNot Nothing Then
            'Move the student to another session if the fclone has been created
            'i.e the mouse has started a drag operation
            'Move the label to the session area tabview and the area view
            sNewSesID = "-1"
            pLocation.X = CInt(fClone.Location.X - (StudentWidth / 2))
            pLocation.Y = CInt(fClone.Location.Y - (StudentHeight / 2))
            APPVIEW.SesTabView.StudentDragDrop(pLocation, sNewSesID)
            If sNewSesID = "-1" Then APPMODEL.ActiveSession.View.StudentDragDrop(fClone.Location, sNewSesID)
            'If the session ID has changed perfom the changes and take another action to the STM also
            If sNewSesID <> "-1" Then
                ' The controller moves the student only when a target session ID was returned.
                APPMODEL.Controller.ChangeStudentSession(Model, Model.SessionID, sNewSesID)
            End If
            ' The drag flag is cleared and the clone is disposed only on this path. The fClone
            ' reference itself is kept.
            m_bDragStarted = False
            fClone.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' For an accepted student, highlights the related students: others on the same machine (same
    ''' MAC) in multi-student mode, otherwise members of the same group and conference. Highlighting
    ''' happens only when more than one student matches.
    ''' </summary>
    Public Sub Student_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oTempList As SortedList
        Dim oSelectedUsers As SortedList
        Dim oUsr As clsUser
        Dim sDisplayText As String
        Dim sEnvironmentText As String
        'Get all accepted users
        If Model.Accepted = True Then
            oTempList = New SortedList
            oSelectedUsers = New SortedList
            If APPMODEL.MultiStudent Then
                'Get all accepted users
                oTempList = APPMODEL.Controller.GetAcceptedUsers
                'Check for mac address matching users
                For Each oUsr In oTempList.Values
                    ' The student itself matches, so the list always holds at least one entry.
                    ' That is why the check uses a count above 1.
                    If oUsr.STMUser.Info.MAC.Equals(Model.STMUser.Info.MAC) Then oSelectedUsers.Add(oUsr.ID.ToString, oUsr)
                Next
                If oSelectedUsers.Count > 1 Then
                    For Each oUsr In oSelectedUsers.Values
                        oUsr.View.HighlightMultiStudent(True)
                    Next
                End If
            Else
                'Check for group matching users
                If Model.Group IsNot Nothing Then
                    'Get all accepted users
                    oTempList = APPMODEL.Controller.GetAcceptedUsers
                    For Each oUsr In oTempList.Values
                        If oUsr.Group IsNot Nothing Then If oUsr.Group.Equals(Model.Group) Then oSelectedUsers.Add(oUsr.ID.ToString, oUsr)
                    Next
                    If oSelectedUsers.Count > 1 Then
                        For Each oUsr In oSelectedUsers.Values
                            oUsr.View.HighlightMultiStudent(True)
                        Next
                    End If
                End If

                If Model.Conference IsNot Nothing Then
                    'Get all accepted users
                    oTempList = APPMODEL.Controller.GetAcceptedUsers
                    For Each oUsr In oTempList.Values
                        If Not oUsr.Conference Is Nothing Then
                            If oUsr.Conference.Equals(Model.Conference) Then
                                ' Uses the indexer rather than Add, because a user already added
                                ' from the group would make Add throw on the duplicate key.
                                oSelectedUsers(oUsr.ID.ToString) = oUsr
                            End If
                        End If
                    Next
                    If oSelectedUsers.Count > 1 Then
                        For Each oUsr In oSelectedUsers.Values
                            oUsr.View.HighlightMultiStudent(True)
                        Next
                    End If
                End If

            End If
        Else
            ' A disconnected student's tooltip lists the name, a 25-dash rule, the status and
            ' session, another rule, and then only the non-empty values among computer name, login
            ' and MAC.
            picBG.Cursor = Cursors.Default
            Dim sSeparator As String = ""
            sEnvironmentText = ""

            sDisplayText = LOCAL.Text("STUD_TTIP_INFO", "Info:") + "  " + LOCAL.Text("STUD_TTIP_DISCONNECTED", "Disconnected") + vbCrLf + LOCAL.Text("STUD_TTIP_SESSION", "Session:") + "  " + Model.Session.Label

            sSeparator = sSeparator.PadRight(25, "-"c)
            If Model.ComputerName.Length > 0 Then sEnvironmentText = LOCAL.Text("STUD_TTIP_COMPNAME", "Computer name:") + "  " + Model.ComputerName + vbCrLf
            If Model.LoginName.Length > 0 Then sEnvironmentText = (sEnvironmentText + LOCAL.Text("STUD_TTIP_USERNAME", "User name (login name):") + "  " + Model.LoginName) + vbCrLf
            If Model.MACAddress.Length > 0 Then sEnvironmentText = sEnvironmentText + LOCAL.Text("STUD_TTIP_MAC", "Computer MAC address:") + "  " + Model.MACAddress

            sDisplayText = Model.Name + vbCrLf + sSeparator + vbCrLf + sDisplayText + vbCrLf + sSeparator + vbCrLf + sEnvironmentText
            ttip.SetToolTip(picRecorder, sDisplayText)
            ttip.SetToolTip(picStud, sDisplayText)

            ttip.Active = True

        End If
    End Sub

    ''' <summary>
    ''' Clears the highlight on every accepted user, not only those highlighted on entry. Nothing is
    ''' done in icon-align view.
    ''' </summary>
    Public Sub Student_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oTempList As SortedList
        If APPMODEL.IconAlignView Then Return

        'Get all accepted users
        If Model.Accepted = True Then
            oTempList = New SortedList
            oTempList = APPMODEL.Controller.GetAcceptedUsers
            For Each usr As clsUser In oTempList.Values
                usr.View.HighlightMultiStudent(False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Alt+right click opens the name editor. Any other right or left click is handled as a click
    ''' on the student.
    ''' </summary>
    Private Sub Name_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
                Me.ShowNameEditbox(True)
            Else
                Student_MouseDown(sender, e)
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Student_MouseDown(sender, e)
        End If
    End Sub

    Private Sub Name_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        'Only handle the lost focus if the change has not been handled to prevent a recursive event
        If m_bHandlingInput = False Then Me.ShowNameEditbox(False)
    End Sub

    ''' <summary>
    ''' Enter closes the editor under the guard flag, so the Leave event raised as the box hides
    ''' does not run the close again.
    ''' </summary>
    Private Sub Name_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        'Handle the Enter key to flag the event being handled and fire the ending action
        If e.KeyCode = Keys.Enter Then
            m_bHandlingInput = True
            Me.ShowNameEditbox(False)
            m_bHandlingInput = False
        End If
    End Sub

    ''' <summary>
    ''' The editor is created once per edit and placed over lblName. Its width is set again on each
    ''' opening to 1.5 times the label width, or picBG's width when the label is empty. For example,
    ''' a 60 px label gives 90 px.
    ''' </summary>
    Private Sub ShowNameEditbox(ByVal bShow As Boolean)
        If bShow Then
            If txtNameEdit Is Nothing Then
                'Create the textbox
                txtNameEdit = New RichTextBox
                With txtNameEdit
                    .Height = lblName.Size.Height + 5
                    If lblName.Width = 0 Then
                        .Width = picBG.Width
                    Else
                        .Width = lblName.Width * 2
                    End If
                    .BorderStyle = BorderStyle.None
                    .ScrollBars = RichTextBoxScrollBars.None
                    .Multiline = False
                End With
                APPVIEW.pnlClassroom.Controls.Add(txtNameEdit)
                txtNameEdit.Parent = APPVIEW.pnlClassroom
                'Handle the events
                AddHandler txtNameEdit.Leave, AddressOf Name_LostFocus
                AddHandler txtNameEdit.KeyDown, AddressOf Name_KeyDown
            End If
            'Set next draw location and position
            With txtNameEdit
                .Text = Model.Name
                .SelectionStart = 0
                .SelectionLength = Me.lblName.Text.Length
                If lblName.Width = 0 Then
                    .Width = CInt(picBG.Width * 1.5)
                Else
                    .Width = CInt(lblName.Width * 1.5)
                End If
                .Location = New Point(lblName.Left, lblName.Top)
                .Visible = True
                .BringToFront()
                .Focus()
            End With
        Else
            'Handle textbox closing
            If Not txtNameEdit Is Nothing Then
                txtNameEdit.Visible = False
                ' Blank or unchanged text is discarded. For a student who is not accepted, the
                ' name is set on the model. For an accepted student, it goes through the STM
                ' "name" property.
                If txtNameEdit.Text.Trim.Length > 0 AndAlso Not txtNameEdit.Text.Equals(Model.Name) Then
                    'Set the new name for the user
                    If Not Model.Accepted Then
                        Model.Name = txtNameEdit.Text
                    Else
                        Model.SetSTMProperty("name", txtNameEdit.Text, True, True)
                    End If
                    'Save the classroom bacause the name is not global
                    APPMODEL.SaveClassfile = True
                End If
                ' The box is removed and disposed on every close, so the next edit creates a new
                ' one.
                If APPVIEW.pnlClassroom.Controls.Contains(txtNameEdit) Then APPVIEW.pnlClassroom.Controls.Remove(txtNameEdit)
                txtNameEdit.Dispose()
                txtNameEdit = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as Name_MouseDown, but opens the position editor.
    ''' </summary>
    Private Sub Pos_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If (Control.ModifierKeys And Keys.Alt) = Keys.Alt Then
                Me.ShowPositionEditbox(True)
            Else
                Student_MouseDown(sender, e)
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Student_MouseDown(sender, e)
        End If
    End Sub

    Private Sub Pos_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        'Only handle the lost focus if the change has not been handled to prevent a recursive event
        If m_bHandlingInput = False Then
            Me.ShowPositionEditbox(False)
            ' lblName is moved back next to lblPos, because the editor had pushed it aside and the
            ' position text may have a new width.
            lblName.Left = lblPos.Left + lblPos.Width
        End If
    End Sub

    Private Sub Pos_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        'Handle the Enter key to flag the event being handled and fire the ending action
        If e.KeyCode = Keys.Enter Then
            m_bHandlingInput = True
            Me.ShowPositionEditbox(False)
            m_bHandlingInput = False
            lblName.Left = lblPos.Left + lblPos.Width
        End If
    End Sub

    Private Sub ShowPositionEditbox(ByVal bShow As Boolean)
        If bShow Then
            ' The editor width is set during creation, but the width applied further down on every
            ' opening is the one that counts.
            If txtPosEdit Is Nothing Then
                'Create the textbox
                txtPosEdit = New RichTextBox
                With txtPosEdit
                    .Height = lblName.Size.Height + 5
                    If lblPos.Width = 0 Then
                        .Width = CInt(picBG.Width / 2)
                    Else
                        .Width = lblPos.Width * 2
                    End If
                    .Width = 20
                    .BorderStyle = BorderStyle.None
                    .ScrollBars = RichTextBoxScrollBars.None
                    .Multiline = False
                End With
                APPVIEW.pnlClassroom.Controls.Add(txtPosEdit)
                txtPosEdit.Parent = APPVIEW.pnlClassroom
                'Handle the events
                AddHandler txtPosEdit.Leave, AddressOf Pos_LostFocus
                AddHandler txtPosEdit.KeyDown, AddressOf Pos_KeyDown
            End If
            'Set next draw location and position
            With txtPosEdit
                .Text = Model.ClassroomPos
                .SelectionStart = 0
                .SelectionLength = lblPos.Text.Length
                If lblPos.Width = 0 Then
                    .Width = CInt(picBG.Width / 2)
                Else
                    .Width = lblPos.Width * 2
                End If
                .Location = New Point(lblPos.Left, lblPos.Top)
                .Visible = True
                .BringToFront()
                .Focus()
            End With
            ' While editing, lblName moves to just after the editor so the two do not overlap.
            lblName.Left = txtPosEdit.Left + txtPosEdit.Width
        Else
            'Handle textbox closing
            If Not txtPosEdit Is Nothing Then
                txtPosEdit.Visible = False
                ' Any change is accepted, including empty text. The class file is marked changed
                ' on every close, even when nothing changed.
                If Not txtPosEdit.Text.Equals(Model.ClassroomPos) Then
                    'Set the new position for the user
                    If Not Model.Accepted Then
                        Model.ClassroomPos = txtPosEdit.Text
                    Else
                        Model.SetSTMProperty("classroom_position", txtPosEdit.Text, True, False)
                    End If
                End If
                'Save the classroom bacause the position is not global
                APPMODEL.SaveClassfile = True
                If APPVIEW.pnlClassroom.Controls.Contains(txtPosEdit) Then APPVIEW.pnlClassroom.Controls.Remove(txtPosEdit)
                txtPosEdit.Dispose()
                txtPosEdit = Nothing
            End If
        End If
    End Sub

    Private Sub mWakeOnLan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mWakeOnLan.Click
        ' WakeOnLan returns False when sending fails. The status line then gives a failure text
        ' that mentions an unknown MAC address.
        If clsSTMController.WakeOnLan(Model) Then
            APPVIEW.AppStatusWrite(LOCAL.Text("APP_STATUS_SWITCH_ON_SENT", "Switch on command sent to student") + " - " + Model.Name, True)
        Else
            APPVIEW.AppStatusWrite(LOCAL.Text("APP_STATUS_SWITCH_ON_FAILED", "Switch on command sending failed. MAC address is unknown for student") + " - " + Model.Name)
        End If
    End Sub

    Private Sub mSendToCorridor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mSendToCorridor.Click
        'Sends the usercontrol object to the corridor. Fires a Object.Location change event
        Dim oUsr As clsUser
        Dim oTempList As SortedList
        oTempList = New SortedList
        ' In multi-student mode, other accepted users on the same machine are sent to the corridor
        ' without animation. Only this student is animated.
        If APPMODEL.MultiStudent Then
            oTempList = APPMODEL.Controller.GetAcceptedUsers
            For Each oUsr In oTempList.Values
                If oUsr.STMUser.Info.MAC.Equals(Model.STMUser.Info.MAC) Then If Not oUsr.Equals(Model) Then oUsr.View.SendToCorridor(False)
            Next
        End If
        'Send this user to corridor
        Me.SendToCorridor(True)
    End Sub

    Private Sub mRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mRemove.Click
        Dim oUsr As clsUser
        Dim oSelectedUsers As SortedList
        ' Matches every user in UsersList, not only accepted ones, by MAC address. The others are
        ' removed first, then this one.
        If APPMODEL.MultiStudent Then
            oSelectedUsers = New SortedList
            'Get all users with their workstations netwaddress matching this users'
            For Each oUsr In APPMODEL.UsersList.Values
                If oUsr.MACAddress.Equals(Model.MACAddress) Then
                    oSelectedUsers.Add(oUsr.ID, oUsr)
                End If
            Next
            For Each oUsr In oSelectedUsers.Values
                If Not oUsr.Equals(Model) Then oUsr.View.RemoveView()

            Next
        End If
        'Remove this user
        Me.RemoveView()
    End Sub

    Private Sub mSesChange_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sender_ As MenuItem
        Dim oSesNew As clsSession
        ' The Tag holds the target clsSession, set when the submenu was built in Initialize.
        sender_ = CType(sender, MenuItem)
        oSesNew = CType(sender_.Tag, clsSession)

        'Call the sesion change in the controller
        APPMODEL.Controller.ChangeStudentSession(Model, Model.SessionID, oSesNew.ID)
    End Sub

    Private Sub mEditName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mEditName.Click
        'Display the name editbox and set proper focus
        Me.ShowNameEditbox(True)
    End Sub

    Private Sub mEditPosition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mEditPosition.Click
        'Display the posiotion editbox and set proper focus
        Me.ShowPositionEditbox(True)
    End Sub

    Private Sub mLogInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mLogInfo.Click
        ' Opens the application log file with the program the shell associates with it.
        Process.Start(APPLOG.FileName)
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Together with DidStudentPlay, this forms a check: clear the flag here, then read it later to
    ''' see whether SetRecPicture got a Playing state in between.
    ''' </summary>
    Friend Sub StartStudentPlayDetection()
        m_bHasStudentPlayed = False
    End Sub

    Friend Function DidStudentPlay() As Boolean
        Return m_bHasStudentPlayed
    End Function

    'Sends the label to the corridor
    Friend Sub SendToCorridor(ByVal bAnimate As Boolean)
        'Animate if the send happens by user selection from the active session
        If bAnimate Then Me.AnimateToCorridor()

        'Move to corridor
        MySTM.ChangeStudentClassroom(Model.STMUser, MySTM.Classroom, MySTM.Corridor)
    End Sub

    'Changes the components visible state to false and removes the student from the class
    Friend Sub RemoveView()
        ' The icons and labels are hidden, and the parent is repainted, before the blocking
        ' animation runs, so the free space is redrawn first.
        Me.CreateStatusPicture(False, 0, Nothing)
        picBG.Visible = False
        lblPos.Visible = False
        lblPairPos.Visible = False
        lblName.Visible = False
        lblPairName.Visible = False

        'Perform a redraw operation to the parent of the views to get the background to update
        picBG.Parent.Refresh()

        'Write a status message about the process
        APPVIEW.AppStatusWrite(LOCAL.Text("STUD_EXCLUDING", "Excluding student") + "  " + Model.Name)
        APPLOG.WriteLine("Excluding student            ID: " + Model.ID.ToString)
        ' Runs for about 300 ms on the calling thread.
        Me.AnimateToCorridor()

        'STM Removes the studnets from the classroom and sends the disable command
        Model.Session.Controller.StudentRemove(Model, True)
        APPMODEL.Controller.ChangeStudentAcceptStatus(Model, False)

        'Set the classfile save modified to true
        APPMODEL.SaveClassfile = True

        APPVIEW.AppStatusWrite(LOCAL.Text("STUD_EXCLUDED", "Student excluded") + "  " + Model.Name, True)
    End Sub

    'Animates the movement of the icon
    Friend Sub AnimateToCorridor()
        'The helper variables
        Dim lStart As DateTime
        ' Animates a full-opacity clone from the student's screen position to the corridor link in
        ' a straight line over 300 ms. It sleeps 5 ms between steps and processes no other
        ' messages meanwhile.
        Dim iLenght As Integer
        Dim iXS As Integer
        Dim iYS As Integer
        Dim iXE As Integer
        Dim iYE As Integer
        Dim iPercent As Double
        Dim lTarget As Point

        'Create cloned frmStudent to move over the boundary
        Me.CloneMe(1)
        ' Screen position is the window position plus the classroom border plus the model's
        ' location.
        fClone.Left = APPVIEW.Left + APPMODEL.ClassRoomBorders.Left + Model.Location.X
        fClone.Top = APPVIEW.Top + APPMODEL.ClassRoomBorders.Top + Model.Location.Y
        fClone.Refresh()
        'Calculate the move to  to the right position
        lTarget = New Point(APPVIEW.lnkCorridor.Parent.Left + APPVIEW.lnkCorridor.Left, APPVIEW.lnkCorridor.Parent.Top + APPVIEW.lnkCorridor.Top)

        iLenght = 300
        lStart = Date.Now()

        'Perform the movement animation
        iXS = fClone.Location.X : iYS = fClone.Location.Y
        iXE = lTarget.X : iYE = lTarget.Y
        Do While Date.Now().Subtract(lStart).TotalMilliseconds() < iLenght
            ' The fraction of time passed sets the position. For example, going from x 500 to x
            ' 100, at 150 ms the fraction is 0.5 and x is 300. The loop stops before the fraction
            ' reaches 1, so the clone ends just short of the target.
            iPercent = Date.Now().Subtract(lStart).TotalMilliseconds() / iLenght
            fClone.Location = New Point(CInt(iXS * (1 - iPercent) + iXE * iPercent), CInt(iYS * (1 - iPercent) + iYE * iPercent))
            Thread.Sleep(5)
        Loop
        'Dispose the movement window
        fClone.Dispose()
    End Sub

    'Sets the language in the controls
    Private Sub CultureChanged() Handles m_oModel.CultureChanged
        'Menuitems
        mEditName.Text = LOCAL.Text("MENU_STUD_NAME", "Name")
        mEditPosition.Text = LOCAL.Text("MENU_STUD_POS", "Position")
        mEdit.Text = LOCAL.Text("MENU_EDIT", "Edit")
        mWakeOnLan.Text = LOCAL.Text("MENU_WAKEONLAN", "Switch on student PC")
        mRemove.Text = LOCAL.Text("MENU_EXCLUDE_LAYOUT", "Exclude from class (and layout)")
        mSendToCorridor.Text = LOCAL.Text("MENU_SENDTO_CORRIDOR", "Send to corridor")
        mChangeSession.Text = LOCAL.Text("MENU_MOVETOSES", "Move to session")
        mMessageClose.Text = LOCAL.Text("MENU_MSG_CLOSE", "Close message")
        mMessageReply.Text = LOCAL.Text("MENU_MSG_REPLY", "Reply to message")

        'Tooltip handling
        With ttip
            .SetToolTip(lblName, LOCAL.Text("STUD_TTIP_NAME", "Name:") + " " + Model.Name)
            .SetToolTip(lblPos, LOCAL.Text("STUD_TTIP_POS", "Position:") + " " + Model.ClassroomPos)
        End With
        Me.SetRecPicture(m_iCurUserPlayerStatus)

        'Failure message handling
        If Model.Failure Then
            Model.FailureText = LOCAL.Text("STUDFAILURE_SW_1", "Student application software versions are not consistent with Tutor software!") + vbCrLf + LOCAL.Text("STUDFAILURE_SW_2", "This may cause system malfunctions.") + vbCrLf + LOCAL.Text("STUDFAILURE_SW_3", "Student software update is recommended.")
        End If
        Me.ShowFailurePicture(Model.Failure)
    End Sub

    ' Creates the move clone
    Private Sub CloneMe(ByVal Opacity As Double)
        ' Builds a top-level copy of the student with the same image and texts, in grey, and shows
        ' it at the given opacity.
        fClone = New frmStudent
        With fClone
            .lblPos.Text = Model.ClassroomPos
            .lblName.Text = Model.Name
            .Model = Model
            .picStud.Image = picStud.Image
            .lblName.ForeColor = Color.Gray
            .lblPos.ForeColor = Color.Gray
            'Show the window
            .Opacity = Opacity
            .Show()
            .BringToFront()
        End With
    End Sub

    ''' <summary>
    ''' Sets the correct student picture according to the current status of the user.
    ''' </summary>
    Friend Sub SetStudPicture()
        ' Chooses the icon in priority order. A locked keyboard, screen or mouse comes first,
        ' except on screen receivers. Then screen-transfer sender, then screen receiver, then the
        ' plain session picture. Only the plain session picture can show the failure overlay.
        Dim imgStud As Image = Nothing
        Dim bSessionPicture As Boolean
        'Don't perform any action if the application is shutting down
        If APPMODEL.ApplicationShuttingDown Then Exit Sub

        If Model.Accepted Then
            'Get the lock states of the workstation
            Dim keyboard_locked As Boolean = CBool(Model.GetSTMProperty(STM.Names.Workstation.LockKeyboard._Path))
            Dim screen_locked As Boolean = CBool(Model.GetSTMProperty(STM.Names.Workstation.LockScreen._Path))
            Dim mouse_locked As Boolean = CBool(Model.GetSTMProperty(STM.Names.Workstation.LockMouse._Path))
            Dim isScreenSendingStreamer As Boolean = Model.is_screen_receiver()

            If (mouse_locked Or keyboard_locked Or screen_locked) AndAlso Not isScreenSendingStreamer Then
                'Set the locked picture
                If Model.ConnectionType = StudentConnectionType.STS2Server Then
                    imgStud = BRAND.GetStudPicture(0)
                Else
                    imgStud = BRAND.GetStudPicture(3)
                End If
            End If

            'Test if the user is screen transfer sender.
            If imgStud Is Nothing Then
                If Model.is_screen_transfer() Then
                    ' A sender gets the screen picture for its session ID, and
                    ' ScreenSendingStudentChanged makes its name bold.
                    imgStud = BRAND.GetStudScreenPicture(Convert.ToInt32(Model.Session.ID))
                    ScreenSendingStudentChanged(True)
                Else
                    ScreenSendingStudentChanged(False)
                End If

                'Check if the user is receiving a screen transfer
                If imgStud Is Nothing Then
                    If isScreenSendingStreamer Then
                        ' A receiver's picture depends on whether this workstation itself is
                        ' sending a screen: picture 2 if so, otherwise 1.
                        If MYWORKSTATION.is_screen_transfer() Then
                            imgStud = BRAND.GetStudPicture(2)
                        Else
                            imgStud = BRAND.GetStudPicture(1)
                        End If
                    End If
                End If
            End If
        Else
            'Set session unavailable images for not accepted users and skip the rest of the operations
            imgStud = BRAND.GetStudSessionPicture(Model.ConnectionType, 7)
            picStud.Image = imgStud
            picBG.BringToFront()
            picBG.Refresh()
            Exit Sub
        End If

        'Get the correct background color according to the current status of the icon
        If imgStud Is Nothing Then
            imgStud = BRAND.GetStudSessionPicture(Model.ConnectionType, Convert.ToInt32(Model.SessionID))
            bSessionPicture = True
        End If
        'Updates the failure image, set the student picture and the background image
        picStud.Image = imgStud
        Me.ShowFailurePicture(Model.Failure And bSessionPicture)
        picBG.BringToFront()
        picBG.Refresh()

        ' show the helpstate rectangle
        If Model.HelpState = True Then Me.m_oModel_HelpStateChanged(Model.HelpState)

        'Update Thumbnailview back color
        If Model.ThumbNailView = True Then
            ' In thumbnail view the labels take the session colour, which replaces the colour
            ' HilightChanged set.
            m_oNameBackColor = Model.Session.BackGroundColor
            Model.ThumbNailView_BringToFront()
        Else
            m_oNameBackColor = Drawing.Color.Transparent

        End If

        lblName.BackColor = m_oNameBackColor
        lblPos.BackColor = m_oNameBackColor
        lblPairName.BackColor = m_oNameBackColor
        lblPairPos.BackColor = m_oNameBackColor
        If APPMODEL.MonitoredStudent IsNot Nothing Then APPMODEL.MonitoredStudent.MonitorView_BringToFront()
    End Sub

    ''' <summary>
    ''' Creates the failure icon at (7,7) inside picBG, with the student menu and mouse handlers,
    ''' and refreshes its tooltip on each show. Hiding it detaches the handlers and disposes the
    ''' icon.
    ''' </summary>
    Private Sub ShowFailurePicture(ByVal bShow As Boolean)
        'Display the correct failure state icon if on and false
        If bShow Then
            If picFailure Is Nothing Then
                'Create the picturebox
                picFailure = New PictureBox
                With picFailure
                    .Parent = picBG
                    .Left = 7
                    .Top = 7
                    .SizeMode = PictureBoxSizeMode.AutoSize
                    .Image = BRAND.ilstStudFailure.Images(0)
                    .BackColor = Color.Transparent
                    .ContextMenu = mStud
                End With
                picBG.Controls.Add(picFailure)
                'Add mouse event handlers to handle right clicking
                AddHandler picFailure.MouseDown, AddressOf Student_MouseDown
                AddHandler picFailure.MouseMove, AddressOf Student_MouseMove
                AddHandler picFailure.MouseUp, AddressOf Student_MouseUp
            End If

            'Set new values and draw the image
            ttip.SetToolTip(picFailure, Model.FailureText)

            picFailure.BringToFront()
            picFailure.Refresh()
        Else
            'Remove the failure icon
            If picBG.Controls.Contains(picFailure) Then
                picBG.Controls.Remove(picFailure)
            End If
            If picFailure IsNot Nothing Then
                RemoveHandler picFailure.MouseDown, AddressOf Student_MouseDown
                RemoveHandler picFailure.MouseMove, AddressOf Student_MouseMove
                RemoveHandler picFailure.MouseUp, AddressOf Student_MouseUp

                picFailure.Image = Nothing
                picFailure.Visible = False
                picFailure.Dispose()
                picFailure = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows the recorder icon and rebuilds the icon tooltip. Negative states update one part of
    ''' the tooltip and keep the last player icon. Positive states set a new player icon and status.
    ''' A state not listed leaves the recorder with no image.
    ''' </summary>
    Public Sub SetRecPicture(ByVal iRecState As Integer)
        Dim imgRec As Image = Nothing
        Dim sToolTip As String = ""
        Dim iAction As Integer
        ' Static locals keep their values between calls for this instance. This is how the last
        ' player text, icon, document and program counts and internet line carry over into later
        ' calls.
        Static sPlayerStatusText As String = ""
        Static sSoftPhoneText As String = ""
        Static sPlayerFileName As String = ""
        Static sSpeechText As String = LOCAL.Text("STUD_TTIP_LAUNCHED_DOCS", "Launched documents:") + "  0"
        Static sActiveProgramCount As String = LOCAL.Text("STUD_TTIP_LAUNCHED_PROGS", "Launched programs:") + "  0"
        Static sLessonStatus As String = ""
        Static imgStatus As Image

        'Don't perform any actions if the application has begun shutting down
        If APPMODEL.ApplicationShuttingDown Then Exit Sub

        'Check if an error occured user closed session while the recorder state was being changed
        If picRecorder Is Nothing Then Exit Sub

        'Remove the recorder picture.
        If Not Model.Accepted Then
            picRecorder.Visible = False
            Exit Sub
        End If

        'Set the toolip texts according to current language
        Dim sFileText As String = LOCAL.Text("STUD_TTIP_FILE", "File:") + "  "
        Dim sPlayerText As String = LOCAL.Text("STUD_TTIP_PLAYER", "Player:") + "  "
        Dim sExceptionText As String = LOCAL.Text("STUD_TTIP_INFO", "Info:") + "  "

        ' The tooltip shows the short file name, or nothing when the model has no full player file
        ' name.
        If Model.PlayerFileFullName Is Nothing Then
            sPlayerFileName = ""
        Else
            sPlayerFileName = Model.PlayerFileName
        End If

        Select Case iRecState
            Case -8
                'handle launched programm count
                Dim iTempCount As Integer = Model.GetLaunchedProgramCount
                sActiveProgramCount = LOCAL.Text("STUD_TTIP_LAUNCHED_PROGS", "Launched programs:") + "  " + iTempCount.ToString
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName

                imgRec = imgStatus
            Case -7
                'handle launched documents count
                Dim iTempCount As Integer = Model.GetLaunchedDocumentCount
                sSpeechText = LOCAL.Text("STUD_TTIP_LAUNCHED_DOCS", "Launched documents:") + "  " + iTempCount.ToString
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName

                imgRec = imgStatus
            Case -6
                'handle internet allowed/disallowed changes
                If APPMODEL.InternetBlockingEnabled Then
                    sSoftPhoneText = LOCAL.Text("STUD_TTIP_WEB_ENABLED", "Internet:  Enabled") + vbCrLf
                Else
                    sSoftPhoneText = ""
                End If

                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                imgRec = imgStatus
            Case -5
                'handle internet allowed/disallowed changes
                If APPMODEL.InternetBlockingEnabled Then
                    sSoftPhoneText = LOCAL.Text("STUD_TTIP_WEB_DISABLED", "Internet:  Disabled") + vbCrLf
                Else
                    sSoftPhoneText = ""
                End If

                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                imgRec = imgStatus
            Case -4
                'handle file open errors in player
                iAction = CInt(Model.GetSTMProperty("player/file/open"))
                If iAction = 0 Then
                    imgRec = imgStatus
                    sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                Else
                    'Set the exception icon
                    imgRec = BRAND.GetStudRecorderPicture(6)
                    If iAction = 27 Or iAction = 19 Then
                        sExceptionText = sExceptionText + LOCAL.Text("STUD_TTIP_ERR_UNSUP_FILE", "Unsupported file format")
                        sToolTip = sPlayerText + LOCAL.Text("STUD_TTIP_OPEN_ERR", "Opening file with player failed") + vbCrLf + sExceptionText + vbCrLf + sFileText + sPlayerFileName
                    Else
                        sToolTip = sPlayerText + LOCAL.Text("STUD_TTIP_OPEN_ERR", "Opening file with player failed") + vbCrLf + sFileText + sPlayerFileName
                    End If
                End If
            ' Shows the exception icon with the error text from the player's STM state.
            Case -3
                'Set the exception icon
                imgRec = BRAND.GetStudRecorderPicture(5)
                'Get the exception text from the player status object
                sExceptionText = sExceptionText + CStr(Model.GetSTMProperty("player/error/errortext"))
                If sExceptionText = Nothing Then sExceptionText = ""
                sToolTip = sPlayerText + LOCAL.Text("STUD_TTIP_OPER_EXC", "Operation exception") + vbCrLf + sExceptionText + vbCrLf + sFileText + sPlayerFileName
            Case -2
                'Keep the current status icon
                imgRec = imgStatus
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
            Case 2, 38
                'Set the Stop icon
                imgRec = BRAND.GetStudRecorderPicture(0)
                sPlayerStatusText = sPlayerText + LOCAL.Text("STUD_TTIP_STOPPED", "Stopped")

                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                ' Only player states are stored in imgStatus, so later negative states show the
                ' last real player icon again.
                imgStatus = imgRec
            Case 3
                sPlayerStatusText = sPlayerText + LOCAL.Text("STUD_TTIP_PLAYING", "Playing")
                'Set the Play icon
                m_bHasStudentPlayed = True
                imgRec = BRAND.GetStudRecorderPicture(1)
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                imgStatus = imgRec
            Case 4, 5
                'Set the Pause icon
                imgRec = BRAND.GetStudRecorderPicture(2)
                sPlayerStatusText = sPlayerText + LOCAL.Text("STUD_TTIP_PAUSED", "Paused")
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                imgStatus = imgRec
            Case 7
                'Set the record icon
                imgRec = BRAND.GetStudRecorderPicture(3)
                sPlayerStatusText = sPlayerText + LOCAL.Text("STUD_TTIP_RECORDING", "Recording")
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                imgStatus = imgRec
            Case 31, 34
                'Set the record stop icon
                If Model.Session.State = Enums.SessionStates.Paused Then
                    imgRec = BRAND.GetStudRecorderPicture(4)
                    sPlayerStatusText = sPlayerText + LOCAL.Text("STUD_TTIP_RECORDING_PAUSED", "Recording paused")
                Else
                    imgRec = BRAND.GetStudRecorderPicture(0)
                    sPlayerStatusText = sPlayerText + LOCAL.Text("STUD_TTIP_STOPPED", "Stopped")
                End If
                sToolTip = sPlayerStatusText + vbCrLf + sFileText + sPlayerFileName
                imgStatus = imgRec
        End Select

        'Set the lesson status
        If Me.m_oModel.LessonInfo Is Nothing Then
            sLessonStatus = Nothing
        Else
            Dim iCompleted As Integer = 0
            Dim iScore As Integer = 0
            Dim iTotalScore As Integer = 0
            sLessonStatus = ""
            sLessonStatus = sLessonStatus + m_oModel.LessonInfo.Title + vbCrLf
            For Each oExercise As ContentWindow2.ExerciseInfo In m_oModel.LessonInfo.Exercises
                iScore += oExercise.Score
                iTotalScore += oExercise.TotalScore
                sLessonStatus = sLessonStatus + "        " + oExercise.Title
                If oExercise.TotalScore > 0 Then
                    sLessonStatus = sLessonStatus + " " + CStr(oExercise.Score) + "/" + CStr(oExercise.TotalScore)
                End If
                sLessonStatus += " - "
                Select Case oExercise.Status
                    Case 0
                        sLessonStatus += "Not started"
                    Case 1
                        sLessonStatus += "Started"
                    Case 2
                        sLessonStatus += "Completed"
                        iCompleted += 1
                End Select
                sLessonStatus += vbCrLf
            Next
            sLessonStatus += vbCrLf
            sLessonStatus = sLessonStatus + "Completed " + CStr(iCompleted) + "/" + CStr(m_oModel.LessonInfo.Exercises.Length) + vbCrLf
            sLessonStatus = sLessonStatus + "Score " + CStr(iScore) + "/" + CStr(iTotalScore) + vbCrLf
        End If

        'Store the player status of the model
        m_iCurUserPlayerStatus = iRecState

        'Set the new tooltip
        Dim sTemp As String = ""
        ' The separator is 30 dashes followed by three spaces.
        sTemp = sTemp.PadRight(30, "-"c) + "   "
        ' Tooltip layout: name, separator, player block, separator, internet line, documents,
        ' programs, and the lesson block when there is one.
        If sLessonStatus Is Nothing Then
            sToolTip = Model.Name + vbCrLf + sTemp + vbCrLf + sToolTip + vbCrLf + sTemp + vbCrLf + sSoftPhoneText + sSpeechText + vbCrLf + sActiveProgramCount + vbCrLf
        Else : sToolTip = Model.Name + vbCrLf + sTemp + vbCrLf + sToolTip + vbCrLf + sTemp + vbCrLf + sSoftPhoneText + sSpeechText + vbCrLf + sActiveProgramCount + vbCrLf + sTemp + vbCrLf + sLessonStatus
        End If
        ttip.SetToolTip(picRecorder, sToolTip)
        ttip.SetToolTip(picStud, sToolTip)
        ttip.UseFading = True

        'Set the tooltip title in case the studnet is the mediasource student
        Me.SetTooltipTitleToModelStudent()
        With picRecorder
            .Image = imgRec
            .Visible = True
            .BringToFront()
            .Refresh()
        End With
        Me.picStud.Refresh()
    End Sub


    ''' <summary>
    '''  Create chairman icon in classroom panel if state is true. Otherwise, if it has been statically created, dispose it.
    ''' </summary>
    ''' <param name="bChairman"></param>
    ''' <remarks></remarks>
    Private Sub SetChairmanInfo(ByVal bChairman As Boolean)

        ' Creates the chairman icon at (7,31) inside picBG, with the student menu and mouse
        ' handlers. Clearing it removes and disposes the icon.
        If bChairman Then
            If picChairman Is Nothing Then
                picChairman = New PictureBox
                With picChairman
                    .Parent = picBG
                    .Left = 7
                    .Top = 31
                    .SizeMode = PictureBoxSizeMode.AutoSize
                    .Image = BRAND.ilstButtonIcons.Images(84)
                    .BackColor = BRAND.CLASSROOM_BACK_COLOR
                    .ContextMenu = mStud
                End With
                picBG.Controls.Add(picChairman)
                'Add mouse event handlers to handle right clicking
                AddHandler picChairman.MouseDown, AddressOf Student_MouseDown
                AddHandler picChairman.MouseMove, AddressOf Student_MouseMove
                AddHandler picChairman.MouseUp, AddressOf Student_MouseUp
            End If
            picChairman.BringToFront()
        Else
            If picBG.Controls.Contains(picChairman) Then
                picBG.Controls.Remove(picChairman)
            End If
            If Not picChairman Is Nothing Then
                picChairman.Visible = False
                picChairman.Dispose()
                picChairman = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes Object so it can accept a clsGroup or a RoundTableLogic.Conference and choose the
    ''' handling by type. Nothing clears the pair row but still leaves it visible.
    ''' </summary>
    Private Sub SetGroupInfo(ByVal oGroup As Object)

        Dim sNameLabel As String = ""
        Dim sPosLabel As String = ""
        Dim sToolTip As String = ""

        ' In activity type 22, a student with a role keeps the pair row for the role handler, and
        ' group or conference changes are ignored.
        If Model.Session.ActivityType = 22 Then
            If Model.STSRole <> InterpretingControl.Role.None Then
                Return
            End If
        End If

        If oGroup IsNot Nothing Then
            If TypeOf (oGroup) Is clsGroup Then
                Dim group As clsGroup = DirectCast(oGroup, clsGroup)

                If group.Labels Is Nothing Then
                    sNameLabel = group.Label
                Else
                    ' When the group has per-user labels, the label under this student's ID is
                    ' used. Otherwise the group's single label is used.
                    sNameLabel = CStr(group.Labels(Me.Model.ID))
                End If
                sToolTip = GetPairNames(group.Users, -1)

            End If
            If TypeOf (oGroup) Is RoundTableLogic.Conference Then
                Dim conference As RoundTableLogic.Conference = DirectCast(oGroup, RoundTableLogic.Conference)
                sNameLabel = conference.GuiName
                sToolTip = GetPairNames(conference, -1)
            End If
        End If
        lblPairPos.ForeColor = Drawing.Color.Black
        lblPairPos.Text = sPosLabel
        lblPairPos.Location = New Point(lblPos.Left, lblPos.Top + lblPos.Height)
        lblPairPos.Visible = True
        lblPairPos.BringToFront()
        lblPairPos.Refresh()
        lblPairPos.ForeColor = Drawing.Color.Black

        lblPairName.Text = sNameLabel
        lblPairName.Location = New Point(lblPairPos.Left + lblPairPos.Width, lblName.Top + lblName.Height)
        lblPairName.ForeColor = Drawing.Color.Black
        lblPairName.Visible = True
        lblPairName.BringToFront()
        lblPairName.Refresh()

        ' The tooltip is set only for a non-empty label. Clearing the group leaves the previous
        ' tooltip on the empty label.
        If Len(sNameLabel) > 0 Then
            Dim sEnvironmentText As String = ""
            sEnvironmentText = sEnvironmentText.PadRight(25, "-"c)
            ttip.SetToolTip(lblPairName, sNameLabel + vbCrLf + sEnvironmentText + vbCrLf + sToolTip)
        End If

        If APPMODEL.MonitoredStudent IsNot Nothing Then APPMODEL.MonitoredStudent.MonitorView_BringToFront()
    End Sub

    ''' <summary>
    ''' Feedback 1 shows status image 0, feedback 2 shows image 1, and any other value removes the
    ''' icon.
    ''' </summary>
    Public Sub SetFollowStatusPicture(ByVal iState As Integer)
        Select Case iState
            Case 1 'Confused
                CreateStatusPicture(True, 0, LOCAL.Text("STUD_TTIP_FB_CONFUSED", "Feedback: Confused") + vbCrLf + LOCAL.Text("STUD_TTIP_FB_CLICK", "Click to clear the feedback"))
            Case 2 'Lost
                CreateStatusPicture(True, 1, LOCAL.Text("STUD_TTIP_FB_LOST", "Feedback: Lost") + vbCrLf + LOCAL.Text("STUD_TTIP_FB_CLICK", "Click to clear the feedback"))
            Case Else
                CreateStatusPicture(False, 0, Nothing)
        End Select
    End Sub

    ''' <summary>
    '''  Moves the informational icons to front. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BringToFrontInfoIcons()
        ' Each call puts its control on top, so the help icon ends above the status icon, and both
        ' above the message.
        If Not Me.rtbMessage Is Nothing Then rtbMessage.BringToFront()
        If Me.picStatus IsNot Nothing Then Me.picStatus.BringToFront()
        If Not Me.picHelp Is Nothing Then Me.picHelp.BringToFront()
    End Sub
    ''' <summary>
    ''' Creates the status icon once, placed next to picBG, and LocationChanged keeps it aligned
    ''' afterwards. Each call sets the image and tooltip. It stays behind while a student is
    ''' monitored, so the monitor view remains on top.
    ''' </summary>
    Private Sub CreateStatusPicture(ByVal bCreate As Boolean, ByVal iIconIndex As Integer, ByVal sIconTooltipText As String)
        If bCreate Then
            'picstatus component will be built if it has not been created. initializes properties of picstatus and place it into classroom panel
            'Then, set properties of picstatus and bring it into front
            If picStatus Is Nothing Then
                picStatus = New PictureBox
                With picStatus
                    .SizeMode = PictureBoxSizeMode.AutoSize
                    If Model.Accepted Then
                        .Top = picBG.Top + 10
                        .Left = picBG.Left + picBG.Width
                    Else
                        .Top = picBG.Top + 2
                        .Left = picBG.Left + picBG.Width - 14
                    End If
                    .Parent = APPVIEW.pnlClassroom
                End With
                APPVIEW.pnlClassroom.Controls.Add(picStatus)
            End If
            With picStatus
                ttip.SetToolTip(picStatus, sIconTooltipText)
                .Image = BRAND.ilstFollowStatus.Images(iIconIndex)
                If APPMODEL.MonitoredStudent Is Nothing Then .BringToFront()
            End With
        Else
            'If the state does not want me to show any icon, remove picstatus from classrom panel and picstatus' image is removed.
            If APPVIEW.pnlClassroom.Controls.Contains(picStatus) Then APPVIEW.pnlClassroom.Controls.Remove(picStatus)
            If Not picStatus Is Nothing Then
                picStatus.Visible = False
                picStatus.Dispose()
                picStatus = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any click clears the STM follow status to 0. This also applies while the icon is showing the
    ''' license warning.
    ''' </summary>
    Private Sub picStatus_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles picStatus.Click
        Model.SetSTMProperty("follow_status", 0, True, False)
    End Sub
    ''' <summary>
    ''' Closes the monitor and thumbnail views, the help request and any open message for this
    ''' student. Dispose and disconnect both call it.
    ''' </summary>
    Private Sub CloseViews()
        'Close the monitor view and thumbnail view if they are open.
        If Me.Model.MonitorView Then
            'Close the monitor view
            Me.Model.MonitorView = False
        End If
        'If the view is a thumbnailview close the view
        If Me.Model.ThumbNailView Then Me.Model.ThumbNailView = False

        'Close all alarms
        If Model.HelpState = True Then Model.HelpState = False

        'Close the message box when log out is pressed.
        If IsNothing(Me.Model.MessageText) = False Then
            Me.CloseMessage()
        End If

    End Sub

    ''' <summary>
    ''' A limit below 10, such as the -1 used in this class, becomes 256. Only accepted users are
    ''' listed. For a limit of 10, a 12-character name becomes its first 10 characters plus "...".
    ''' Each line ends with a space, and the last line break is removed.
    ''' </summary>
    Public Shared Function GetPairNames(ByVal oStudCollection As SortedList(Of String, clsUser), ByVal charCountInName As Integer) As String
        If oStudCollection Is Nothing Then Return ""

        If charCountInName < 10 Then charCountInName = 256
        If oStudCollection.Count < 1 Then
            Return ""
        Else
            Dim sb As New Text.StringBuilder
            Dim Name As String
            For Each user As clsUser In oStudCollection.Values
                If user.Accepted Then
                    Name = user.Name
                    If Name.Length > charCountInName Then Name = Name.Substring(0, charCountInName) + "..."
                    sb.Append(Name + " " + vbCrLf)
                End If
            Next

            ' Removing only the final CRLF leaves the trailing space on the last name.
            Name = sb.ToString()
            If Name.EndsWith(vbCrLf) Then
                Name = Name.Remove(Name.Length - 2, 2)
            End If
            Return Name
        End If

    End Function

    <CLSCompliant(False)> _
    Public Shared Function GetPairNames(ByVal conf As Conference, ByVal charCountInName As Integer) As String
        If conf Is Nothing Then Return ""

        If charCountInName < 10 Then charCountInName = 256

        If conf.Participants.Count < 1 Then
            Return ""
        Else
            Dim s As String
            Dim sb As New Text.StringBuilder
            For i As Integer = 0 To conf.Participants.Count - 1
                Dim p As Participant = conf.Participants.Item(i)
                ' This workstation's participant is found by comparing against a new Participant
                ' built from its STM user.
                If p.Equals(New RoundTableLogic.Participant(MYWORKSTATION.STMUser)) Then Continue For
                s = CStr((CType(p.User, STM.Objects.IStateListOwner)).StateListInterface.GetProperty("name"))
                If s Is Nothing Then Return String.Empty
                If s.Length > charCountInName Then s = s.Substring(0, charCountInName) & "..."
                sb.Append(s & " " & vbCrLf)
            Next
            s = sb.ToString
            If s.EndsWith(vbCrLf) Then
                s = s.Remove(s.Length - 2, 2)
            End If
            Return s
        End If

    End Function


    ''' <summary>
    ''' Applies the same enable rule as Initialize to submenu items 0 to 5 by position. It expects
    ''' all six session items to have been created.
    ''' </summary>
    Friend Sub ModuleInfoChanged()
        Dim i As Integer
        For i = 0 To 5
            'Disable change to session menuitem based on the singlesession mode setting
            If APPMODEL.AllSessionsEnabled = True Then
                mChangeSession.MenuItems(i).Enabled = True
            Else
                mChangeSession.MenuItems(i).Enabled = (i = APPMODEL.SingleSessionID)
            End If
        Next
    End Sub

    Private Sub CloseMessage()
        ' Clearing Model.Message closes the message on the model.
        Me.Model.Message = Nothing
        'Remove the message state of the user
        If Not APPMODEL.ApplicationShuttingDown AndAlso APPMODEL.NewStudentMessage Then
            Dim efs As New PropertyBag
            efs.Inherit = True
            efs.SessionsInherit = True
            efs.SetProperty("Message/User", Nothing)
            MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, Model.STMUser, efs)
        End If
    End Sub

    ''' <summary>
    ''' The title and icon apply to every tooltip of this student, because they all share one
    ''' ToolTip.
    ''' </summary>
    Private Sub SetTooltipTitleToModelStudent()
        If m_bModelStudent = True Then
            ttip.ToolTipIcon = ToolTipIcon.Info
            ttip.ToolTipTitle = LOCAL.Text("STUD_TTIP_MODSTUD_MEDIA", "Model student - Media source to session") + " " + Model.Session.Label
        Else
            ttip.ToolTipIcon = ToolTipIcon.None
            ttip.ToolTipTitle = ""
        End If
    End Sub

    ''' <summary>
    ''' A model student gets a bold dark blue name. Clearing it copies lblPos's font and resets the
    ''' colour. ScreenSendingStudentChanged writes the same label and title, so whichever runs last
    ''' decides.
    ''' </summary>
    Friend Sub ModelUserChanged(ByVal bModel As Boolean)
        Me.m_bModelStudent = bModel
        If bModel = True Then
            With lblName
                .Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                .ForeColor = Color.DarkBlue
            End With
        Else
            lblName.Font = lblPos.Font
            lblName.ForeColor = Color.Black
        End If
        Me.SetTooltipTitleToModelStudent()
    End Sub

    ''' <summary>
    ''' Colours picBG, which is only visible as the one-pixel border around picStud.
    ''' </summary>
    Friend Sub HighlightMultiStudent(ByVal bHighligth As Boolean)
        If bHighligth Then
            picBG.BackColor = Color.DarkBlue
        Else
            picBG.BackColor = Color.Transparent
        End If
    End Sub

    ''' <summary>
    ''' Shown for a screen-transfer sender. The static flag keeps the all-students title from being
    ''' replaced by the session title until sending stops.
    ''' </summary>
    Private Sub ScreenSendingStudentChanged(ByVal bSending As Boolean)
        'Handles the screen media transfer streamer student's icon. Streamer only!
        Static bm_screen_tooltip As Boolean

        'Sends the screen feed to workstations
        If bSending Then
            'Set the text style for screen sending student
            Thread.Sleep(200)
            ttip.ToolTipIcon = ToolTipIcon.Info
            With lblName
                .Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                .ForeColor = Color.DarkBlue
            End With
            If MySTM.is_screen_receiver Then
                bm_screen_tooltip = True
                ttip.ToolTipTitle = LOCAL.Text("STUD_TTIP_MODSTUD_SCREEN", "Model student - Screen and audio source to all students")
            Else
                If Not bm_screen_tooltip Then
                    ttip.ToolTipTitle = LOCAL.Text("STUD_TTIP_MODSTUD_SCREEN_SES", "Model student - Screen and audio source to session") + " " + Model.Session.Label
                End If
            End If
        Else
            ttip.ToolTipIcon = ToolTipIcon.None
            ttip.ToolTipTitle = ""
            lblName.Font = lblPos.Font
            lblName.ForeColor = Color.Black
            bm_screen_tooltip = False
        End If
    End Sub

#Region " EVENT HANDLERS "
    Private Sub mMessageClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMessageClose.Click
        Me.CloseMessage()
    End Sub

    ''' <summary>
    ''' Any mouse button opens the message menu at the click point.
    ''' </summary>
    Private Sub Message_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbMessage.MouseDown
        'Shows the context menu on top of the message location
        rtbMessage.ContextMenu.Show(rtbMessage, New Point(e.X, e.Y))
    End Sub

    Private Sub mMessageReply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMessageReply.Click
        'Opens the message send window by pressing ESC and sets the location for the new message box
        System.Windows.Forms.SendKeys.Send("{ESC}")
        APPMODEL.MessageSendViewLocation = New Point(APPVIEW.Left + APPMODEL.ClassRoomBorders.Left + Model.Location.X, APPVIEW.Top + APPMODEL.ClassRoomBorders.Top + Model.Location.Y)
        APPMODEL.MessageReceiver = Model
    End Sub
#End Region

End Class
