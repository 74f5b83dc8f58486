' The student icons of the classroom as the tutor uses them once logged in (behind the licence
' check, see ClassroomState): accepting, selecting, moving to another session or the corridor,
' renaming, excluding and monitoring, each through the icon's own mouse handlers and menu, checked in
' the program's model and in the state-manager stand-in.
Imports System.Linq
Imports BrandPridelio.TutorCommon
Imports Tutor400
Imports Tutor400.Tests.ClassroomState

<Collection("Tutor400")>
Public Class ClassroomTests
    Implements IClassFixture(Of ClassroomState)

    Public Sub New(ByVal oState As ClassroomState)
        Model.ActiveSession = Model.Sessions("0")
    End Sub

    ''' <summary>An accepted student of session 0; students sent elsewhere by other tests are taken back first.</summary>
    Private Shared Function Student() As clsUser
        For Each oStud As clsUser In Students().Where(Function(u) u.SessionID <> "0")
            Menu(oStud, "mChangeSession").MenuItems(0).PerformClick()
        Next
        Events.Deliver()
        Return Model.UsersList.Values.First(Function(u) u.Accepted)
    End Function

    Private Shared Function Menu(ByVal oStud As clsUser, ByVal sName As String) As MenuItem
        Return CType(Reach.Get(oStud.View, sName), MenuItem)
    End Function

    Private Shared Sub Click(ByVal oStud As clsUser, ByVal eButton As MouseButtons)
        oStud.View.Student_MouseDown(oStud.View.picStud, New MouseEventArgs(eButton, 1, 5, 5, 0))
        Events.Deliver()
    End Sub

    <Fact>
    Public Sub AcceptedStudentHasItsIconInTheActiveSessionAndItsWorkstationInTheSession()
        Dim oStud As clsUser = Student()
        Assert.Equal(4, Model.UsersList.Values.Where(Function(u) u.Accepted).Count())
        Assert.Same(Model.Sessions("0"), oStud.Session)
        Assert.Contains(oStud.STMUser, UsersOf(Model.Sessions("0").STMSession.UserListInterface))
        Assert.Contains(oStud.STMUser, UsersOf(MySTM.Classroom.UserListInterface))
        Assert.Contains(oStud.View.picStud.Parent, CType(Reach.Get(Model.View, "pnlClassroom"), Panel).Controls.Cast(Of Control))
        Assert.Empty(Corridor)
    End Sub

    <Fact>
    Public Sub ClickedWhileTheSessionSelectsTheStudentBecomesItsSelection()
        Dim oStud As clsUser = Student()
        Dim oSes As iClassRoomControls = Model.ActiveSession
        oSes.StudentSelectionState = StudSelectionState.SelectingToSession
        Click(oStud, MouseButtons.Left)
        oSes.StudentSelectionState = StudSelectionState.Idle
        Assert.Same(oStud, Model.ActiveSession.SelectedStudent)
        Assert.Null(Model.MonitoredStudent)
    End Sub

    <Fact>
    Public Sub MovedToAnotherSessionTheStudentsWorkstationChangesSession()
        Dim oStud As clsUser = Student()
        Menu(oStud, "mChangeSession").MenuItems(2).PerformClick()
        Events.Deliver()
        Assert.Equal("2", oStud.SessionID)
        Assert.Contains(oStud.STMUser, UsersOf(Model.Sessions("2").STMSession.UserListInterface))
        Assert.DoesNotContain(oStud.STMUser, UsersOf(Model.Sessions("0").STMSession.UserListInterface))
    End Sub

    <Fact>
    Public Sub StudentsOfAStartedSessionCannotBeMovedOrExcluded()
        Dim oStud As clsUser = Student()
        Reach.Set(Model.ActiveSession, "State", GUICommon.Enums.SessionStates.Active)
        Click(oStud, MouseButtons.Right)
        Reach.Set(Model.ActiveSession, "State", GUICommon.Enums.SessionStates.Prepared)
        Assert.False(Menu(oStud, "mChangeSession").Enabled)
        Assert.False(Menu(oStud, "mRemove").Enabled)
        Assert.False(Menu(oStud, "mSendToCorridor").Enabled)
        Click(oStud, MouseButtons.Right)
        Assert.True(Menu(oStud, "mChangeSession").Enabled)
    End Sub

    <Fact>
    Public Sub SentToTheCorridorTheStudentWaitsThereUntilTheTutorTakesItBack()
        Dim oStud As clsUser = Student()
        Menu(oStud, "mSendToCorridor").PerformClick()
        Events.Deliver()
        Assert.False(oStud.Accepted)
        Assert.Contains(oStud.STMUser, UsersOf(MySTM.Corridor.UserListInterface))
        Assert.DoesNotContain(oStud.STMUser, UsersOf(MySTM.Classroom.UserListInterface))
        Assert.True(Corridor.ContainsValue(oStud))
        Students()
        Assert.True(oStud.Accepted)
    End Sub

    <Fact>
    Public Sub RenamedStudentKeepsItsNameInTheLayoutAndTheStateManager()
        Dim oStud As clsUser = Student()
        For Each sName As String In {"Cy Dunn", "  "}
            Menu(oStud, "mEditName").PerformClick()
            Dim txtName As RichTextBox = CType(Reach.Get(oStud.View, "txtNameEdit"), RichTextBox)
            txtName.Text = sName
            Reach.Call(oStud.View, "Name_KeyDown", txtName, New KeyEventArgs(Keys.Enter))
            Events.Deliver()
        Next
        ' A blank name is not taken.
        Assert.Equal("Cy Dunn", oStud.Name)
        Assert.Equal("Cy Dunn", oStud.View.lblName.Text)
        Assert.Equal("Cy Dunn", StateOf(oStud.STMUser, "name"))
        Assert.True(Model.SaveClassfile)
    End Sub

    <Fact>
    Public Sub ExcludedStudentLeavesTheLayoutForTheCorridor()
        Dim oStud As clsUser = Student()
        Dim oWorkstation As STM.Objects.IUser = oStud.STMUser
        Menu(oStud, "mRemove").PerformClick()
        Events.Deliver()
        Assert.False(Model.UsersList.ContainsValue(oStud))
        Assert.DoesNotContain(oWorkstation, UsersOf(MySTM.Classroom.UserListInterface))
        Assert.Contains(oWorkstation, UsersOf(MySTM.Corridor.UserListInterface))
        ' Waiting in the corridor, it is a student the layout does not know.
        Assert.False(Corridor.ContainsValue(oStud))
        Assert.Single(Corridor.Values.Cast(Of clsUser).Where(Function(u) u.STMUser Is oWorkstation))
    End Sub

    <Fact>
    Public Sub ClickedStudentsScreenIsMonitoredUntilTheMonitorCloses()
        Dim oStud As clsUser = Student()
        Click(oStud, MouseButtons.Left)
        Assert.Same(oStud, Model.MonitoredStudent)
        Assert.Same(Workstation.STMUser, StateOf(oStud.STMUser, "Monitor"))
        Dim fScreen As Form = CType(Reach.Get(MySTM, "fScreenView"), Form)
        Assert.True(fScreen.Visible)
        Assert.Equal(oStud.Name, fScreen.Text)

        fScreen.Close()
        Events.Deliver()
        Assert.Null(Model.MonitoredStudent)
        Assert.Null(StateOf(oStud.STMUser, "Monitor"))
        Assert.False(fScreen.Visible)
    End Sub

End Class
