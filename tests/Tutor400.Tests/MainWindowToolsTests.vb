' The main window's title bar and resize handles, its Tools, Help and hidden menus, the corridor and
' the selection of students with the mouse, through the window's own handlers on a classroom that
' ClassroomBehindLicence builds behind the licence check (see there where the tests begin).
Imports System.Diagnostics
Imports System.Linq
Imports BrandPridelio.TutorCommon
Imports Tutor400

<Collection("Tutor400")>
Public Class MainWindowToolsTests

    Private Shared ReadOnly Property Model As clsAppModel
        Get
            Return TutorState.Model
        End Get
    End Property

    ''' <summary>Runs a handler of the main window as its control would.</summary>
    Private Shared Sub Click(ByVal sHandler As String)
        Reach.Call(Model.View, sHandler, Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>The icon of the state manager stand-in's student number iWs (STM.ini).</summary>
    Private Shared Function Student(ByVal iWs As Integer) As clsUser
        Return Model.UsersList.Values.First(Function(u) u.ComputerName = "STUDENT-0" & iWs)
    End Function

    ''' <summary>The workstation numbers of a state manager user list.</summary>
    Private Shared Function WsIds(ByVal oList As STM.Objects.IUserList) As List(Of Integer)
        Dim oIds As New List(Of Integer)
        For i As Integer = 0 To oList.Count - 1
            If oList.GetUserInterface(i).Type = STM.Enums.UserType.Student Then oIds.Add(oList.GetUserInterface(i).WsId)
        Next
        oIds.Sort()
        Return oIds
    End Function

    ''' <summary>The corridor's Accept all button, then the state manager's answers.</summary>
    Private Shared Sub AcceptAll()
        Reach.Call(Reach.Get(ClassroomState.MySTM, "fCorridor"), "btnAcceptAll_Click", Nothing, EventArgs.Empty)
        ClassroomBehindLicence.Pump(Function() Model.UsersList.Values.Where(Function(u) u.Accepted).Count() = 4, 5000)
    End Sub

    ''' <summary>
    ''' Drags the left button over the classroom from one point to another, given in the classroom
    ''' panel's coordinates; the handlers read the pointer's place on the screen.
    ''' </summary>
    Private Shared Sub RubberBand(ByVal pFrom As Point, ByVal pTo As Point)
        Dim oPanel As Control = CType(Reach.Get(Model.View, "pnlClassroom"), Control)
        Dim pOrigin As New Point(Model.View.Left + Model.ClassRoomBorders.Left, Model.View.Top + Model.ClassRoomBorders.Top)
        Cursor.Position = New Point(pOrigin.X + pFrom.X, pOrigin.Y + pFrom.Y)
        Reach.Call(Model.View, "pnlClassroom_MouseDown", oPanel, New MouseEventArgs(MouseButtons.Left, 1, pFrom.X, pFrom.Y, 0))
        Cursor.Position = New Point(pOrigin.X + pTo.X, pOrigin.Y + pTo.Y)
        Reach.Call(Model.View, "pnlClassroom_MouseMove", oPanel, New MouseEventArgs(MouseButtons.Left, 0, pTo.X, pTo.Y, 0))
        Reach.Call(Model.View, "pnlClassroom_MouseUp", oPanel, New MouseEventArgs(MouseButtons.Left, 1, pTo.X, pTo.Y, 0))
    End Sub

    <Fact>
    Public Sub AcceptingFromTheCorridorPutsTheStudentsInTheClassAndTheActiveSession()
        Using New ClassroomBehindLicence
            Click("lnkCorridor_LinkClicked")
            Assert.True(CType(Reach.Get(ClassroomState.MySTM, "fCorridor"), Form).Visible)
            Model.ActiveSession = Model.Sessions("2")
            AcceptAll()

            For iWs As Integer = 1 To 4
                Assert.True(Student(iWs).Accepted)
                Assert.Equal("2", Student(iWs).SessionID)
            Next
            Assert.Equal({1, 2, 3, 4}, WsIds(ClassroomState.MySTM.Classroom.UserListInterface))
            Assert.Equal({1, 2, 3, 4}, WsIds(Model.Sessions("2").STMSession.UserListInterface))
            Assert.Empty(WsIds(ClassroomState.MySTM.Corridor.UserListInterface))
            Assert.Equal(0, ClassroomState.MySTM.CorridorStudents.Count)
        End Using
    End Sub

    ''' <summary>Add selects students for the active session; the rectangle takes those it holds.</summary>
    <Fact>
    Public Sub RubberBandAddsTheStudentsInsideTheRectangleToTheActiveSession()
        Using New ClassroomBehindLicence(True)
            AcceptAll()
            Model.ActiveSession = Model.Sessions("1")
            Model.StudentSelectionState = StudSelectionState.Active
            Dim pStud As Point = Student(2).Location
            RubberBand(New Point(pStud.X + 10, pStud.Y + 10), New Point(pStud.X + 20, pStud.Y + 20))

            Assert.Equal({"0", "1", "0", "0"}, {Student(1).SessionID, Student(2).SessionID, Student(3).SessionID, Student(4).SessionID})
            Assert.Equal({2}, WsIds(Model.Sessions("1").STMSession.UserListInterface))
            Assert.Equal({1, 3, 4}, WsIds(Model.Sessions("0").STMSession.UserListInterface))
            Assert.False(Student(2).Hilight)
            Assert.Equal(StudSelectionState.NotSelecting, Model.StudentSelectionState)
        End Using
    End Sub

    ''' <summary>
    ''' In Move the rectangle's selection stays for the drag; an align button lines the selected
    ''' icons up at once, and a rectangle drawn in an align mode aligns what it holds.
    ''' </summary>
    <Fact>
    Public Sub MoveKeepsTheSelectionAndTheAlignModesLineTheSelectedIconsUp()
        Using New ClassroomBehindLicence(True)
            AcceptAll()
            Student(4).Location = New Point(Student(4).Location.X, 120)
            Click("mnuIconAlignment_Click")
            Dim fAlign As Form = CType(Reach.Get(Model.Controller, "fIconAlign"), Form)
            Assert.True(fAlign.Visible)
            Assert.Equal(AlignmentMode.Move, Model.StudentAlignmentMode)

            Dim pFrom As Point = Student(3).Location
            RubberBand(New Point(pFrom.X + 10, pFrom.Y + 10), New Point(Student(4).Location.X + 20, 140))
            Assert.Equal({False, False, True, True}, {Student(1).Hilight, Student(2).Hilight, Student(3).Hilight, Student(4).Hilight})

            Reach.Call(fAlign, "Button_Click", Reach.Get(fAlign, "btnTop"))
            Assert.Equal(AlignmentMode.Top, Model.StudentAlignmentMode)
            Assert.Equal({pFrom.Y, pFrom.Y}, {Student(3).Location.Y, Student(4).Location.Y})
            Assert.False(Student(3).Hilight)

            ' Icons that meet on one point are set apart by 10 pixels each way.
            Reach.Call(fAlign, "Button_Click", Reach.Get(fAlign, "btnLeft"))
            RubberBand(New Point(pFrom.X + 10, pFrom.Y + 10), New Point(Student(4).Location.X + 20, pFrom.Y + 20))
            Assert.Equal(New Point(pFrom.X, pFrom.Y), Student(3).Location)
            Assert.Equal(New Point(pFrom.X + 10, pFrom.Y + 10), Student(4).Location)

            fAlign.Close()
            Assert.False(Model.IconAlignView)
            Assert.Equal(AlignmentMode.None, Model.StudentAlignmentMode)
        End Using
    End Sub

    ''' <summary>
    ''' The names come from the workstation the state manager knows; the menu's mark shows the
    ''' naming that Preferences chose.
    ''' </summary>
    <Fact>
    Public Sub ChangeNamesAppliesTheChosenNaming()
        Using New ClassroomBehindLicence
            AcceptAll()
            Model.SaveClassfile = False
            Model.StudentNameSelection = StudentNameSelectionType.PCName
            Click("mnuPCName_Click")
            Assert.Equal("STUDENT-03", Student(3).Name)
            Assert.Equal("STUDENT-03", Student(3).STMUser.StateListInterface.GetProperty("name"))
            Assert.True(CType(Reach.Get(Model.View, "mnuPCName"), MenuItem).Checked)
            Assert.True(Model.SaveClassfile)

            Click("mnuIPAddress_Click")
            Assert.Equal("127.0.0.103", Student(3).Name)
            ' Without an LDAP name the login name stands.
            Click("mnuLDAPUsername_Click")
            Assert.Equal("student03", Student(3).Name)
        End Using
    End Sub

    ''' <summary>An icon made for a waiting workstation takes its student from the corridor.</summary>
    <Fact>
    Public Sub AddStudentIconsAddsAnIconToTheActiveSession()
        Using New ClassroomBehindLicence
            Model.ActiveSession = Model.Sessions("3")
            Click("mnuIconAdd_Click")
            Dim fIcons As Form = CType(Reach.Get(Model.View, "m_fIconAdd"), Form)
            CType(Reach.Get(fIcons, "txtName"), Control).Text = "Eve Adams"
            CType(Reach.Get(fIcons, "txtPCName"), Control).Text = "PC-09"
            Reach.Call(fIcons, "btnAdd_ButtonMouseClick", New Object() {Nothing})
            Assert.Equal("", CType(Reach.Get(fIcons, "txtName"), Control).Text)
            CType(Reach.Get(fIcons, "txtName"), Control).Text = "Ann Lee"
            CType(Reach.Get(fIcons, "txtPCName"), Control).Text = "STUDENT-03"
            Reach.Call(fIcons, "btnAdd_ButtonMouseClick", New Object() {Nothing})
            ClassroomBehindLicence.Pump(Function() Model.UsersList.Values.Where(Function(u) u.Accepted).Count() = 1, 3000)

            Dim oEve As clsUser = Model.UsersList.Values.First(Function(u) u.Name = "Eve Adams")
            Assert.Equal({"PC-09", "3"}, {oEve.ComputerName, oEve.SessionID})
            Assert.False(oEve.Accepted)
            Dim oAnn As clsUser = Model.UsersList.Values.First(Function(u) u.ComputerName = "STUDENT-03")
            Assert.True(oAnn.Accepted)
            Assert.Equal({3}, WsIds(Model.Sessions("3").STMSession.UserListInterface))
        End Using
    End Sub

    ''' <summary>
    ''' A name already in the layout is warned of, with spaces round it too; so is the computer of
    ''' each student who shares a name with another.
    ''' </summary>
    <Fact>
    Public Sub AddStudentIconsWarnsOfANameOrComputerAlreadyInTheLayout()
        Using New ClassroomBehindLicence
            Click("mnuIconAdd_Click")
            Dim fIcons As Form = CType(Reach.Get(Model.View, "m_fIconAdd"), Form)
            Dim lstShown As New List(Of String)
            Dim pAdd As Action(Of String, String) = Sub(sName, sPC)
                                                        CType(Reach.Get(fIcons, "txtName"), Control).Text = sName
                                                        CType(Reach.Get(fIcons, "txtPCName"), Control).Text = sPC
                                                        OnMessage(lstShown)
                                                        Reach.Call(fIcons, "btnAdd_ButtonMouseClick", New Object() {Nothing})
                                                        ForgetWindows()
                                                    End Sub
            pAdd("Ann Lee", "PC-21")
            pAdd("Ann Lee ", "PC-22")
            pAdd("Bo Park", Model.UsersList.Values.Last(Function(u) u.Name = "Ann Lee").ComputerName)
            Assert.Equal({"Given Student name already exists in the layout.", "Given Computer name already exists."},
                         lstShown.Select(Function(s) s.Split({" " & vbNewLine}, StringSplitOptions.None)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub CheckStudentSoftwareListsTheStudentsWithTheirVersions()
        Using New ClassroomBehindLicence
            AcceptAll()
            Click("mnuCheckStudSW_Click")
            Dim oList As ListView = CType(Reach.Get(Model.Controller, "fUpdateSW.lstStudents"), ListView)
            Assert.Equal({"STUDENT-01", "STUDENT-02", "STUDENT-03", "STUDENT-04"}, oList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            Assert.Equal({"127.0.0.102", "student02"}, {oList.Items(1).SubItems(1).Text, oList.Items(1).SubItems(2).Text})
            Assert.Equal(Student(2).VersionText, oList.Items(1).SubItems(3).Text)
        End Using
    End Sub

    <Fact>
    Public Sub StudentSettingsAsksTheStudentsForTheirSoundSettings()
        Using New ClassroomBehindLicence
            AcceptAll()
            Click("mnuStudSettings_Click")
            Dim oList As ListView = CType(Reach.Get(Model.View.fStudSettings, "lstSoundSetStuds"), ListView)
            ClassroomBehindLicence.Pump(Function() oList.Items.Count = 4, 3000)
            Assert.Equal(4, oList.Items.Count)
            Assert.All(oList.Items.Cast(Of ListViewItem), Sub(i) Assert.Equal("Querying...", i.SubItems(2).Text))
            Model.View.fStudSettings.Close()
            Assert.Null(Model.View.fStudSettings)
        End Using
    End Sub

    ''' <summary>
    ''' Collecting logs ends, with the wait message closed, when the student reports an exception and
    ''' the server's log folder is missing.
    ''' </summary>
    <Fact>
    Public Sub CollectingLogsEndsOnAStudentsExceptionAndAMissingServerLogFolder()
        Using New ClassroomBehindLicence
            AcceptAll()
            Click("mnuStudSettings_Click")
            Dim fSettings As frmStudSettings = Model.View.fStudSettings
            CType(Reach.Get(fSettings, "tabSettings"), TabControl).SelectedIndex = 2
            Dim oList As ListView = CType(Reach.Get(fSettings, "lstLogfilesStuds"), ListView)
            oList.Items(0).Checked = True
            CType(Reach.Get(fSettings, "chkCollectTutorLog"), CheckBox).Checked = False
            CType(Reach.Get(fSettings, "chkCollectServer"), CheckBox).Checked = True
            Dim lstTexts As New List(Of String)
            OnMessage(lstTexts)
            Reach.Call(fSettings, "btnCollectLogs_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"Compressing Tutor system log files failed" & vbCrLf & vbCrLf}, lstTexts)

            Dim oBag As New STM.Objects.PropertyBag
            oBag.SetProperty("LogfilesCollect/State", 3)
            ClassroomState.MySTM.Statemanager.CommonOperations.SetState(ClassroomState.MySTM.Classroom, CType(oList.Items(0).Tag, clsUser).STMUser, oBag)
            Dim tmrDelay As Timer = CType(Reach.Get(fSettings, "tmrDelay"), Timer)
            ClassroomBehindLicence.Pump(Function() Not tmrDelay.Enabled, 5000)
            Assert.False(tmrDelay.Enabled)
            Assert.Empty(Application.OpenForms.OfType(Of frmWaitMessage))
            fSettings.Close()
        End Using
    End Sub

    ''' <summary>A state picked in the STM status window fills the panel, also when its value holds an equals sign.</summary>
    <Fact>
    Public Sub STMStatusFillsThePanelWithThePickedState()
        Using New ClassroomBehindLicence
            ClassroomState.MySTM.SetClassroomProperty("Lesson/Link", "page?id=7")
            Click("mnuSTMStatus_Click")
            Dim fSTM As Form = CType(Reach.Get(Model.View, "m_fSTM"), Form)
            CType(Reach.Get(fSTM, "chkChangeProperty"), CheckBox).Checked = True
            Dim oNodes As New Stack(Of TreeNode)(CType(Reach.Get(fSTM, "tView"), TreeView).Nodes.Cast(Of TreeNode))
            Dim oNode As TreeNode = oNodes.Pop()
            Do Until oNode.Text = "Link = page?id=7"
                For Each oChild As TreeNode In oNode.Nodes
                    oNodes.Push(oChild)
                Next
                oNode = oNodes.Pop()
            Loop
            Reach.Call(fSTM, "tView_AfterSelect", Nothing, New TreeViewEventArgs(oNode))
            Assert.Equal({"Lesson/Link", "page?id=7"}, {CType(Reach.Get(fSTM, "txtPropName"), Control).Text, CType(Reach.Get(fSTM, "txtValue"), Control).Text})
            Click("mnuSTMStatus_Click")
        End Using
    End Sub

    <Fact>
    Public Sub AskStudentNamesSendsTheQuestionToTheClass()
        Using New ClassroomBehindLicence
            Dim oLog As New IO.StringWriter
            Dim oListener As New TextWriterTraceListener(oLog)
            Trace.Listeners.Add(oListener)
            Model.ExtremeLogging = True
            Try
                Click("mnuAskStudNames_Click")
            Finally
                Model.ExtremeLogging = False
                Trace.Listeners.Remove(oListener)
            End Try
            Assert.Contains("<- SendRequestMessage to all Type: AskName", oLog.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheApplicationAndCloses()
        Using New ClassroomBehindLicence
            Click("mnuAbout_Click")
            Dim fAbout As Form = CType(Reach.Get(Model.Controller, "fAboutView"), Form)
            Assert.True(fAbout.Visible)
            Assert.Equal(Reach.Global("BRAND").THISAPPLICATION_NAME, CType(Reach.Get(fAbout, "lblAppName"), Control).Text)
            Reach.Call(fAbout, "btnClose_Click", Nothing, EventArgs.Empty)
            Assert.False(Model.AboutView)
            Assert.True(fAbout.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' The system test's activity loop sets the session's state on the state manager, and the STM
    ''' status window shows the classroom's tree.
    ''' </summary>
    <Fact>
    Public Sub SystemTestCyclesTheSessionAndSTMStatusShowsTheClassroom()
        Using New ClassroomBehindLicence
            AcceptAll()
            Click("mnuSystemTest_Click")
            Dim fTest As Form = Model.View.SystemTestWindow
            Assert.Equal(4, CType(Reach.Get(fTest, "rtxtStuds"), Control).Text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length)
            CType(Reach.Get(fTest, "chkStart"), CheckBox).Checked = True
            Assert.Equal(1, Model.ActiveSession.STMSession.StateListInterface.GetProperty("SessionState"))
            CType(Reach.Get(fTest, "chkStart"), CheckBox).Checked = False
            Assert.Equal(3, Model.ActiveSession.STMSession.StateListInterface.GetProperty("SessionState"))
            fTest.Close()
            Assert.Null(Model.View.SystemTestWindow)

            Click("mnuSTMStatus_Click")
            Dim oTree As TreeView = CType(Reach.Get(Model.View, "m_fSTM.tView"), TreeView)
            Dim oNames As List(Of String) = oTree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()
            Assert.Contains("ClassRoom " & ClassroomState.MySTM.Classroom.Name, oNames)
            Click("mnuSTMStatus_Click")
            Assert.Null(Reach.Get(Model.View, "m_fSTM"))
        End Using
    End Sub

    ''' <summary>
    ''' Stopped, the system test's audio test ends the call it was in and the thumbnail test reports
    ''' a student who never answered as such; every test starts with no interval, and the monitor
    ''' view test whose only student has left ends and stays ended.
    ''' </summary>
    <Fact>
    Public Sub SystemTestsStartAndStopCleanly()
        Using New ClassroomBehindLicence
            AcceptAll()
            ' Only the first student is still in the class when the window opens.
            For iWs As Integer = 2 To 4
                Model.Controller.ChangeStudentAcceptStatus(Student(iWs), False)
            Next
            Click("mnuSystemTest_Click")
            Dim fTest As Form = Model.View.SystemTestWindow
            Dim Check As Func(Of String, CheckBox) = Function(sName) CType(Reach.Get(fTest, sName), CheckBox)
            For Each sBox As String In {"txtInterval", "txtAudiotestInterval", "txtThumbnailInterval", "txtRespnseInterval", "txtMonitorViewInterval", "txtMixerTestInterval"}
                CType(Reach.Get(fTest, sBox), TextBox).Text = ""
            Next
            For Each sTest As String In {"chkStart", "chkResponseTest", "chkMixerTest"}
                Check(sTest).Checked = True
                Check(sTest).Checked = False
            Next
            Check("chkAudiotestStart").Checked = True
            Assert.True(Model.ActiveSession.is_session_call())
            Check("chkAudiotestStart").Checked = False
            Assert.False(Model.Sessions.Values.Any(Function(s) s.is_session_call()))

            Check("chkThumbnail").Checked = True
            Check("chkThumbnail").Checked = False
            Assert.Contains("Response time MAX: no response", CType(Reach.Get(fTest, "txtThumbNail"), Control).Text)

            CType(Reach.Get(fTest, "txtWebInterval"), TextBox).Text = ""
            Check("chkUtil").Checked = True
            Check("chkUtil").Checked = False

            Model.Controller.ChangeStudentAcceptStatus(Student(1), False)
            Check("chkMonitorViewTestStart").Checked = True
            Assert.False(Check("chkMonitorViewTestStart").Checked)
            Assert.False(CType(Reach.Get(fTest, "tmrMonitorViewTest"), Timer).Enabled)
            fTest.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CorridorLinkStopsFlashingInItsOwnColour()
        Using New ClassroomBehindLicence
            Dim oLink As LinkLabel = CType(Reach.Get(Model.View, "lnkCorridor"), LinkLabel)
            Model.View.FlashCorridorLink(True)
            Assert.Equal(Color.Red, oLink.LinkColor)
            Click("lnkCorridor_LinkClicked")
            Assert.Equal(oLink.ForeColor, oLink.LinkColor)
        End Using
    End Sub

    <Fact>
    Public Sub HiddenMenuDisablesAudiosAndMixerAndAppliesTheConnection()
        Using New ClassroomBehindLicence
            Click("mnuDisableAudio_Click")
            Assert.Equal(AudioModeType.InputOnly, Model.AudioMode)
            Assert.False(CType(Reach.Get(Model.ClassroomControls, "m_oView.btnAllCall"), Control).Visible)
            Click("mnuDisableMixer_Click")
            Assert.True(ClassroomState.MySTM.MixerDisabled)

            Model.ConnectionMode = ConnectionType.Slow_WLAN
            Click("mnuApplyConnectionSettings_Click")
            Assert.Equal(CInt(ConnectionType.Slow_WLAN), ClassroomState.MySTM.Classroom.StateListInterface.GetProperty("Workstation/Net/ConnectionMode"))
        End Using
    End Sub

    ''' <summary>
    ''' The drawn title bar moves the window, maximises and restores it; the handles resize it,
    ''' never below its minimum, and the title bar's buttons keep their place.
    ''' </summary>
    <Fact>
    Public Sub TitleBarMovesMaximisesAndTheHandlesResize()
        Using New ClassroomBehindLicence(True)
            Dim oView As frmAppView = Model.View
            Dim oTitle As Object = Reach.Get(oView, "picTitleStretch")
            Cursor.Position = New Point(300, 10)
            Reach.Call(oView, "TitleBar_MouseDown", oTitle, New MouseEventArgs(MouseButtons.Left, 1, 300, 10, 0))
            Cursor.Position = New Point(340, 40)
            Reach.Call(oView, "TitleBar_MouseMove", oTitle, New MouseEventArgs(MouseButtons.Left, 0, 300, 10, 0))
            Reach.Call(oView, "TitleBar_MouseUp", oTitle, New MouseEventArgs(MouseButtons.Left, 1, 300, 10, 0))
            Assert.Equal(New Point(40, 30), oView.Location)
            Assert.Equal(New Point(40, 30), Model.Location)

            Reach.Call(oView, "AppButton_MouseUp", Reach.Get(oView, "picAppMaximize"), New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Equal(FormWindowState.Maximized, Model.WinState)
            Assert.Equal(Screen.FromControl(oView).WorkingArea, oView.Bounds)
            Dim oClose As Control = CType(Reach.Get(oView, "picAppClose"), Control)
            Assert.Equal({12, oView.ClientSize.Width - 8}, {oClose.Top, oClose.Right})
            Reach.Call(oView, "picTitleStretch_DoubleClick", oTitle, EventArgs.Empty)
            Assert.Equal(FormWindowState.Normal, Model.WinState)
            Assert.Equal(New Rectangle(40, 30, 1100, 800), oView.Bounds)

            For Each sHandle As String In {"picResizeCorner", "picResizeRight"}
                Dim oHandle As Object = Reach.Get(oView, sHandle)
                Cursor.Position = New Point(600, 600)
                Reach.Call(oView, "ResizeHandle_MouseDown", oHandle, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                Cursor.Position = New Point(660, 640)
                Reach.Call(oView, "ResizeHandle_MouseMove", oHandle, New MouseEventArgs(MouseButtons.Left, 0, 1, 1, 0))
                Reach.Call(oView, "ResizeHandle_MouseUp", oHandle, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Next
            Assert.Equal(New Size(1220, 840), oView.Size)
            Assert.Equal(New Size(1220, 840), Model.Size)
            Assert.Equal(oView.ClientSize.Width - 8, oClose.Right)

            Dim oCorner As Object = Reach.Get(oView, "picResizeCorner")
            Cursor.Position = New Point(600, 600)
            Reach.Call(oView, "ResizeHandle_MouseDown", oCorner, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Cursor.Position = New Point(0, 0)
            Reach.Call(oView, "ResizeHandle_MouseMove", oCorner, New MouseEventArgs(MouseButtons.Left, 0, 1, 1, 0))
            Assert.Equal(New Size(1000, 700), oView.Size)
        End Using
    End Sub

End Class
