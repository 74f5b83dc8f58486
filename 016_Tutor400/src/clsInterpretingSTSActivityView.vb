' Tutor-side screen for an interpreting activity. It places the control buttons, lets the tutor
' mark students as delegates or numbered interpreters, and starts, pauses and stops the group
' audio and player as the session state changes. A click on a student goes through
' SelectedStudentChanged into ChangeStudentRole. ChangeStudentRole keeps interpreter numbers
' gap-free, moves interpreters between per-number groups held in grpsInterp, and copies each role
' and number into STM properties. The delegate discussion session is found through the APPMODEL_
' handlers and kept in sesDelegates, which GroupAudioActivate and the Join button use. Each
' session state change runs SessionStateChanged, which calls EnableActivityControls first and then
' sets the buttons and audio for that state.
Imports System.Collections.Generic
Imports Tutor400.clsActivityHandler.meResultText
Imports STMCommon.Constants
Imports STM.Enums
Imports BrandPridelio.TutorCommon
Imports STM.Objects
Imports InterpretingControl
Imports CMCCommon
Imports NCommon
Imports GUICommon
Imports Pridelio.GUI
Imports System.Windows.Input
''' <summary>
''' Builds on clsActivityView, which supplies btnStartActivity, btnEndActivity, picActBG, Session
''' and the base state handlers that the overrides below call.
''' </summary>
Public Class clsInterpretingSTSActivityView
Inherits clsActivityView
#Region "Private constants/vars: "
    ''' <summary>
    ''' Toggle whose Favourite1 state means the players are locked; the button then offers "Free",
    ''' as set in PlayerLock_Changed and CultureChanged.
    ''' </summary>
    Private WithEvents btnFreeLock As New CmdButton.CmdButton
    Private WithEvents btnReplay As New CmdButton.CmdButton
#End Region
    Private WithEvents btnSelectInterpreters As New CmdButton.CmdButton
    Private WithEvents btnSelectDelegates As New CmdButton.CmdButton
    Private WithEvents btnJoinDelegates As New CmdButton.CmdButton
    Private WithEvents btnOverrideInterpreterMics As New CmdButton.CmdButton
    ''' <summary>
    ''' Shown only while the Select interpreters toggle is pressed (EnableActivityControls).
    ''' </summary>
    Dim lblInterpreterSelectHelp As New Label
    ''' <summary>
    ''' Declared WithEvents so the APPMODEL_ handlers below receive ClassroomAvailable,
    ''' SessionsAvailable and STSSessionChanged.
    ''' </summary>
    Private WithEvents m_oAppModel As clsAppModel
    ''' <summary>
    ''' ID of the delegate discussion session, "STSDelegates_" followed by Session.Label; for
    ''' example, label "A" gives "STSDelegates_A".
    ''' </summary>
    Private m_DelegateSessionId As String
    Private grpDelegates As clsGroup
    ''' <summary>
    ''' Set only when STSSessionChanged reports a session whose ID matches, and cleared on Remove or
    ''' Dispose; audio start and stop and the Join button all act on it.
    ''' </summary>
    Private sesDelegates As STM.Objects.ISession
    ''' <summary>
    ''' Interpreter groups keyed by interpreter number. A number holds one student, or two when a
    ''' dual booth was picked with left Ctrl.
    ''' </summary>
    Private grpsInterp As New Dictionary(Of Integer, clsGroup)
    ''' <summary>
    ''' Buttons are stacked from the bottom up: Replay 30 px above the panel bottom, Free/Lock just
    ''' above it, Start above that with End beside it. Each block reads the Top of the button placed
    ''' before it, so the order of these blocks matters.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()
        m_oAppModel = APPMODEL
        With btnReplay
            Me.picActBG.Controls.Add(btnReplay)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point((.Parent.Width - .Width) / 2, (Me.picActBG.Height - .Height - 30))
            .Visible = True
            .Enabled = False
        End With
        With btnFreeLock
            Me.picActBG.Controls.Add(btnFreeLock)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            .Location = New Point(21, btnReplay.Top - .Height - 3)
            .Visible = True
            .Enabled = False
        End With
        With btnStartActivity
            Me.picActBG.Controls.Add(btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.OneShot
            .Location = New Point(21, btnFreeLock.Top - .Height - 3)
            .Visible = True
            .Enabled = False
        End With
        With btnEndActivity
            Me.picActBG.Controls.Add(btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.OneShot
            ' End starts one pixel inside Start's right edge (Left + Width - 1), so the two
            ' buttons share a border.
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            .Enabled = False
        End With
        With btnSelectDelegates
            Me.picActBG.Controls.Add(btnSelectDelegates)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            ' The selection toggles stack downward from ActivityAreaTop and stretch from x = 21 to
            ' the right edge of the panel.
            .Location = New Point(21, ActivityAreaTop + 20)
            .Width = .Parent.Width - .Left
            .BackColor = Color.Transparent
            .ButtonTextAlign = ContentAlignment.MiddleCenter
        End With
        With btnSelectInterpreters
            Me.picActBG.Controls.Add(btnSelectInterpreters)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            .Location = New Point(21, btnSelectDelegates.Bottom + 3)
            .Width = .Parent.Width - .Left
            .BackColor = Color.Transparent
            .ButtonTextAlign = ContentAlignment.MiddleCenter
        End With
        With lblInterpreterSelectHelp
            Me.picActBG.Controls.Add(btnSelectInterpreters)
            .Parent = picActBG
            .Location = New Point(0, btnSelectInterpreters.Bottom + 3)
            .Width = .Parent.Width - .Left
            .BackColor = Color.Transparent
            .Visible = False
        End With
        With btnJoinDelegates
            Me.picActBG.Controls.Add(btnJoinDelegates)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            ' Join is placed 100 px above Start, and Mic override goes directly below Join.
            .Location = New Point(21, btnStartActivity.Top - 100)
            .Width = .Parent.Width - .Left
            .BackColor = Color.Transparent
            .ButtonTextAlign = ContentAlignment.MiddleCenter
        End With
        With btnOverrideInterpreterMics
            Me.picActBG.Controls.Add(btnOverrideInterpreterMics)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton150_20_STS
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            .Location = New Point(21, btnJoinDelegates.Bottom + 3)
            .Width = .Parent.Width - .Left
            .BackColor = Color.Transparent
            .ButtonTextAlign = ContentAlignment.MiddleCenter
            .Enabled = False
        End With

        ' CultureChanged sets every button text and reads Session.State, so it runs only after all
        ' buttons exist.
        CultureChanged()
        ' When sessions already exist while the view is built, the two handlers are called
        ' directly in event order. The classroom call derives the delegate session ID and looks up
        ' the session; the sessions call then resets every user to Audience.
        If APPMODEL.AreSessionsAvailable Then
            APPMODEL_ClassroomAvailable(MySTM.Classroom)
            APPMODEL_SessionsAvailable(True)
        End If
    End Sub

#Region "IDisposable Support"
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overrides Sub Dispose()
        ' Local cleanup runs before MyBase.Dispose, while Session and the buttons are still in use
        ' here.
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            btnEndActivity.Dispose()
            btnStartActivity.Dispose()
            btnFreeLock.Dispose()
            btnReplay.Dispose()
            ' Each interpreter leaves their group before the role is reset, because
            ' RemoveInterpreter returns at once when STSInterpreterNum is 0. All per-user STS
            ' properties are then removed together in one bag.
            If Session IsNot Nothing Then
                Session.RemoveSTMProperty("STS/Session", True)
                For Each user As clsUser In Session.Users.Values
                    If user.STSRole = InterpretingControl.Role.Interpreter Then
                        RemoveInterpreter(user)
                    End If
                    user.STSRole = InterpretingControl.Role.None
                    user.SetSTMProperty("STS/Role", InterpretingControl.Role.None, True, True)
                    Dim pbag As New PropertyBag
                    pbag.SetProperty("STS/InterpreterLanquage", Nothing)
                    pbag.SetProperty("STS/InterpreterNum", Nothing)
                    pbag.SetProperty("STS/InterpreterSession", Nothing)
                    pbag.SetProperty("STS/DelegateMute", Nothing)
                    user.RemoveSTMPropertyBag(pbag)

                    MySTM.RemoveStudentFromActivityGroup(user)
                Next
                ' Drops any interpreter group left with no users, together with its STM session.
                RemoveEmptyGroups()
            End If

            ' The delegate discussion session is deleted only when MySTM and its state manager are
            ' still present.
            If sesDelegates IsNot Nothing AndAlso MySTM IsNot Nothing AndAlso MySTM.Statemanager IsNot Nothing Then
                MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, sesDelegates)
                sesDelegates = Nothing
            End If
        End If
    End Sub
#End Region
#Region "APPMODEL_"
    ''' <summary>
    ''' If the classroom has no session with the derived ID, creation is requested. Otherwise the
    ''' existing session is passed to STSSessionChanged as a Create, so sesDelegates is set the same
    ''' way as for a new session.
    ''' </summary>
    Public Sub APPMODEL_ClassroomAvailable(ByVal a_Classroom As STM.Objects.IClassRoom) Handles m_oAppModel.ClassroomAvailable
        If Session IsNot Nothing Then
            m_DelegateSessionId = "STSDelegates_" & Session.Label
            Dim Delegateses As STM.Objects.ISession = _
                CType(MySTM.Classroom, STM.Objects.ISessionListOwner).SessionListInterface.GetSessionInterface(m_DelegateSessionId)
            If Delegateses Is Nothing Then
                MySTM.Statemanager.CommonOperations.CreateSession(MySTM.Classroom, m_DelegateSessionId, STM.Enums.SessionType.Discussion)
            Else
                APPMODEL_STSSessionChanged(Delegateses, StateOperation.Create)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every user starts as Audience with interpreter number 0, both locally and as an STM
    ''' property. The session's "STS/Session" property then publishes the delegate session ID.
    ''' </summary>
    Public Sub APPMODEL_SessionsAvailable(ByVal a_Available As Boolean) Handles m_oAppModel.SessionsAvailable
        If Session IsNot Nothing Then
            If a_Available Then
                If m_DelegateSessionId Is Nothing OrElse m_DelegateSessionId = "" Then
                    m_DelegateSessionId = "STSDelegates_" & Session.Label
                End If
                For Each user As clsUser In Session.Users.Values
                    user.STSRole = InterpretingControl.Role.Audience
                    user.STSInterpreterNum = 0
                    user.SetSTMProperty("STS/Role", InterpretingControl.Role.Audience, True, True)
                    user.SetSTMProperty("STS/InterpreterNum", 0, True, True)
                    user.Location = user.Location
                Next
                Session.SetSTMProperty("STS/Session", m_DelegateSessionId, True, False)

            End If
        End If
    End Sub
    Public Sub APPMODEL_STSSessionChanged(ByVal a_pSession As STM.Objects.ISession, ByVal a_StateOperation As STM.Enums.StateOperation) Handles m_oAppModel.STSSessionChanged
        If Session IsNot Nothing Then
            ' Only the session whose ID equals the delegate session ID derived from this label is
            ' taken as the delegate session.
            If a_pSession.SessionId = "STSDelegates_" & Session.Label Then
                ' On Remove, the published "STS/Session" property is dropped along with the
                ' reference.
                If a_StateOperation = StateOperation.Remove Then
                    Session.RemoveSTMProperty("STS/Session", True)
                    sesDelegates = Nothing
                Else
                    sesDelegates = a_pSession
                End If
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' The selection state decides the role a click gives: Delegate while selecting delegates,
    ''' Interpreter while selecting interpreters, Audience otherwise. Holding left Ctrl during
    ''' interpreter selection asks for a dual booth. Clicking a student who already has that role
    ''' sets them back to Audience.
    ''' </summary>
    Friend Overrides Sub SelectedStudentChanged(ByVal oStud As clsUser)
        Dim oRole As InterpretingControl.Role = InterpretingControl.Role.Audience
        Dim oOldRole As InterpretingControl.Role = oStud.STSRole
        Dim selectingDual As Boolean = False

        If Session.StudentSelectionState = StudSelectionState.SelectDelegates Then
            oRole = InterpretingControl.Role.Delegate
        End If

        If Session.StudentSelectionState = StudSelectionState.SelectInterpreters Then
            oRole = InterpretingControl.Role.Interpreter
            selectingDual = Keyboard.IsKeyDown(Key.LeftCtrl)
        End If

        Me.ChangeStudentRole(oStud, oRole, oOldRole, selectingDual)
        oStud.View.Student_MouseEnter(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' After renumbering, any interpreter whose group ID differs from the name built from their
    ''' current number is taken out of that group and added under the new number. For example, an
    ''' interpreter moved from 3 to 2 leaves "&lt;id&gt;interpreter3" and joins number 2's group.
    ''' </summary>
    Private Sub UpdateInterpreterGroups()
        For Each User As clsUser In Session.Users.Values
            If User.STSRole = InterpretingControl.Role.Interpreter AndAlso _
                User.STSInterpreterNum() <> 0 Then
                If User.Group IsNot Nothing AndAlso User.Group.ID <> GetInterpreterSessionName(User) Then
                    RemoveInterpreter(User)
                End If
                If User.Group Is Nothing Then
                    AddInterpreter(User)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the highest interpreter number in use and that interpreter's group, or 0 and Nothing
    ''' when there are no interpreters. With a strict &gt; comparison, the first user found with the
    ''' top number provides the group.
    ''' </summary>
    Private Sub GetLastInterpreter(ByRef lastPosition As Integer, ByRef lastGroup As clsGroup)
        lastPosition = 0
        lastGroup = Nothing
        For Each User As clsUser In Session.Users.Values
            If User.STSRole = InterpretingControl.Role.Interpreter AndAlso _
                User.STSInterpreterNum() > lastPosition Then
                lastPosition = User.STSInterpreterNum
                lastGroup = User.Group
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keys are collected first and removed afterwards, because a Dictionary cannot be changed
    ''' while it is being enumerated.
    ''' </summary>
    Private Sub RemoveEmptyGroups()
        Dim removes As New List(Of Integer)
        For Each kvp As KeyValuePair(Of Integer, clsGroup) In grpsInterp
            Dim intid As Integer = kvp.Key
            Dim grp As clsGroup = kvp.Value
            If grp.Users.Count = 0 Then
                APPMODEL.Groups.Remove(grp.ID)
                removes.Add(intid)
                If grp.STMSession IsNot Nothing Then
                    MySTM.RemoveSession(grp.STMSession)
                End If
            End If
        Next
        For Each i As Integer In removes
            grpsInterp.Remove(i)
        Next
    End Sub
    ''' <summary>
    ''' Number 0 means the student is not numbered, and nothing happens. An existing group gets the
    ''' student once, keyed by the student's ID string, and joins the STM session only if the group
    ''' has one. A new group is registered in APPMODEL.Groups and grpsInterp, and an STM discussion
    ''' session with the same name is requested. Both paths publish the group ID as
    ''' "STS/InterpreterSession".
    ''' </summary>
    Private Sub AddInterpreter(ByRef oStud As clsUser)
        If oStud.STSInterpreterNum = 0 Then Exit Sub
        If grpsInterp.ContainsKey(oStud.STSInterpreterNum) Then
            Dim grpInterp As clsGroup = grpsInterp.Item(oStud.STSInterpreterNum)
            If Not grpInterp.Users.ContainsKey(oStud.ID.ToString) Then
                grpInterp.Users.Add(oStud.ID.ToString, oStud)
            End If
            oStud.Group = grpInterp
            oStud.SetSTMProperty("STS/InterpreterSession", grpInterp.ID, True, True)
            If grpInterp.STMSession IsNot Nothing Then
                MySTM.AddUserToSession(oStud.STMUser, grpInterp.STMSession, False)
            End If
        Else
            ' Group ID and session name are the same string, which lets UpdateInterpreterGroups
            ' compare Group.ID with GetInterpreterSessionName.
            Dim grpInterp As New clsGroup With {.ID = GetInterpreterSessionName(oStud)}
            grpInterp.Users.Add(oStud.ID.ToString, oStud)
            oStud.Group = grpInterp
            APPMODEL.Groups.Add(grpInterp.ID, grpInterp)
            grpsInterp.Add(oStud.STSInterpreterNum, grpInterp)
            MySTM.CreateSession(GetInterpreterSessionName(oStud), SessionType.Discussion)
            oStud.SetSTMProperty("STS/InterpreterSession", grpInterp.ID, True, True)
        End If
    End Sub
    ''' <summary>
    ''' Finds the grpsInterp entry holding the student's current Group object, by identity rather
    ''' than by number. If none is found, nothing changes, and "STS/InterpreterSession" also stays.
    ''' The last member to leave also removes the group, its STM session and its key.
    ''' </summary>
    Private Sub RemoveInterpreter(ByRef oStud As clsUser)
        If oStud.STSInterpreterNum = 0 Then Exit Sub
        Dim grpInterp As clsGroup = Nothing
        Dim lngPos As Integer = 0
        For Each kvp As KeyValuePair(Of Integer, clsGroup) In grpsInterp
            If kvp.Value.Equals(oStud.Group) Then
                grpInterp = kvp.Value
                lngPos = kvp.Key
                Exit For
            End If
        Next
        If grpInterp IsNot Nothing Then
            oStud.Group = Nothing
            grpInterp.Users.Remove(oStud.ID.ToString)
            If grpInterp.STMSession IsNot Nothing Then
                MySTM.RemoveUserFromSession(oStud.STMUser, grpInterp.STMSession, False)
            End If
            If grpInterp.Users.Count = 0 Then
                APPMODEL.Groups.Remove(grpInterp.ID)
                MySTM.RemoveSession(grpInterp.STMSession)
                grpsInterp.Remove(lngPos)
            End If
            oStud.RemoveSTMProperty("STS/InterpreterSession", True)
        End If
    End Sub
    ''' <summary>
    ''' Closes the gap left by a freed number. If another interpreter still holds iNum, such as a
    ''' dual-booth partner, nothing is renumbered; otherwise every higher number drops by one. For
    ''' example, numbers 1, 2, 3 with 2 freed become 1, 2, and the former 3 is now 2.
    ''' </summary>
    Private Sub UpdateInterpreterNumbers(ByVal iNum As Integer)
        For Each User As clsUser In Session.Users.Values
            If User.STSRole = InterpretingControl.Role.Interpreter AndAlso _
                User.STSInterpreterNum() = iNum Then
                Exit Sub 'a student got the number, no renumbering necessary
            End If
        Next

        For Each User As clsUser In Session.Users.Values
            If User.STSRole = InterpretingControl.Role.Interpreter AndAlso _
                User.STSInterpreterNum() > iNum Then
                User.SetSTMProperty("STS/InterpreterNum", User.STSInterpreterNum - 1, True, True)
                User.STSInterpreterNum -= 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Both overloads build the same name; for example, session ID 7 and number 2 give
    ''' "7interpreter2".
    ''' </summary>
    Private Function GetInterpreterSessionName(ByVal user As clsUser) As String
        Return GetInterpreterSessionName(user.STSInterpreterNum)
    End Function
    Private Function GetInterpreterSessionName(ByVal num As Integer) As String
        Return Session.ID.ToString & "interpreter" & num.ToString
    End Function
    ''' <summary>
    ''' Tears down the old role, applies the new one, and then stores the role locally and as the
    ''' "STS/Role" property. Passing the student's current role again toggles them to Audience.
    ''' </summary>
    Private Sub ChangeStudentRole(ByRef oStud As clsUser, ByVal role As InterpretingControl.Role, ByVal roleold As InterpretingControl.Role, Optional ByVal selectingDual As Boolean = False)
        If roleold = InterpretingControl.Role.Delegate Then
            If oStud.Group IsNot Nothing AndAlso oStud.Group.STMSession IsNot Nothing Then
                MySTM.RemoveUserFromSession(oStud.STMUser, oStud.Group.STMSession, False)
            End If
            MySTM.RemoveStudentFromActivityGroup(oStud)
        End If
        ' The order matters. The group is left while the old number is still set. The number is
        ' cleared so this student is not counted by UpdateInterpreterNumbers. Then the others are
        ' renumbered, regrouped under their new numbers, and empty groups are pruned.
        If roleold = InterpretingControl.Role.Interpreter AndAlso oStud.STSInterpreterNum <> 0 Then
            RemoveInterpreter(oStud)
            Dim [rem] As Integer = oStud.STSInterpreterNum
            oStud.STSInterpreterNum = 0
            UpdateInterpreterNumbers([rem])
            oStud.SetSTMProperty("STS/InterpreterNum", 0, True, True)
            UpdateInterpreterGroups()
            RemoveEmptyGroups()
        End If
        If roleold = role Then
            role = InterpretingControl.Role.Audience
        Else
            If role = InterpretingControl.Role.Delegate Then
                MySTM.AddStudentToSTSGroup(oStud, m_DelegateSessionId)
                If oStud.Group IsNot Nothing AndAlso oStud.Group.STMSession IsNot Nothing Then
                    MySTM.AddUserToSession(oStud.STMUser, oStud.Group.STMSession, False)
                End If
            End If
            ' The new interpreter is numbered after the last one. With Ctrl held and the last
            ' group holding exactly one member, the student shares that number as booth partner;
            ' otherwise they get lp + 1. For example, with interpreters 1 and 2 (2 alone), a
            ' Ctrl-click gives 2 and a plain click gives 3; the first interpreter gets 1 because
            ' lp is 0.
            If role = InterpretingControl.Role.Interpreter Then
                Dim lgroup As clsGroup = Nothing
                Dim lp As Integer = 0
                Me.GetLastInterpreter(lp, lgroup)
                If selectingDual Then
                    If lgroup IsNot Nothing AndAlso lgroup.Users.Count = 1 Then
                        oStud.STSInterpreterNum = lp
                        AddInterpreter(oStud)
                    Else
                        oStud.STSInterpreterNum = lp + 1
                        AddInterpreter(oStud)
                    End If
                Else
                    oStud.STSInterpreterNum = lp + 1
                    AddInterpreter(oStud)
                End If
                ' The number is published only after AddInterpreter has placed the student in a
                ' group.
                oStud.SetSTMProperty("STS/InterpreterNum", oStud.STSInterpreterNum, True, True)
            End If
        End If
        roleold = oStud.STSRole
        oStud.SetSTMProperty("STS/Role", role, True, True)
        oStud.STSRole = role
    End Sub
    ''' <summary>
    ''' The Free/Lock text follows the button state, using the same rule as PlayerLock_Changed.
    ''' </summary>
    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()
        UpdateStateButtonTexts(Session.State)
        If btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        btnReplay.ButtonText = LOCAL.Text("ACT_BTN_REPLAY", "Replay")
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        btnSelectInterpreters.ButtonText = LOCAL.Text("ACT_STS_SELECT_INTERPRETERS", "Select interpreters")
        btnSelectDelegates.ButtonText = LOCAL.Text("ACT_STS_SELECT_DELEGATES", "Select delegates")

        btnJoinDelegates.ButtonText = LOCAL.Text("ACT_STS_JOIN_DELEGATES", "Join discussion")
        btnOverrideInterpreterMics.ButtonText = LOCAL.Text("ACT_STS_OVERRIDE_DELEGATES", "Mic override")

        lblInterpreterSelectHelp.Text = LOCAL.Text("ACT_STS_INTERPRETER_SELECT_HELP", "Press and hold left CTRL to select dual booth interpreters")
    End Sub
    ''' <summary>
    ''' Disconnecting disables the whole panel; the current state's button rules are then applied
    ''' again.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        picActBG.Enabled = bConnected
        SessionStateChanged(Session.State)
    End Sub
    ''' <summary>
    ''' Any non-zero lock state counts as locked: the button goes to Favourite1 and offers "Free".
    ''' </summary>
    Public Overrides Sub PlayerLock_Changed(ByVal iLockState As Integer)
        If iLockState Then
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        Else
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.None
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        End If
        btnFreeLock.ButtonRefresh()
        MyBase.PlayerLock_Changed(iLockState)
    End Sub
    ''' <summary>
    ''' Set to True on pause and back to False after Start, Init or Halt. A Continue after a pause
    ''' therefore calls GroupAudioActivate(True, True), which skips the player Start event call.
    ''' </summary>
    Dim bRecOverride As Boolean
    ''' <summary>
    ''' EnableActivityControls(True) runs first; each case then overrides the buttons for its state.
    ''' </summary>
    Friend Overrides Sub SessionStateChanged(ByVal iState As GUICommon.Enums.SessionStates)
        EnableActivityControls(True)
        Select Case iState
            Case Enums.SessionStates.ssInit
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                ' Start needs a connection and at least one accepted interpreter.
                btnStartActivity.Enabled = (is_connection AndAlso Session.Controller.GetAcceptedInterpretersCount > 0)
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                bRecOverride = False
                MyBase.SessionStateChanged(iState)
            Case Enums.SessionStates.ssStart
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnEndActivity.Enabled = True
                btnStartActivity.Enabled = (is_connection And (Not PauseDenied))
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection

                If (is_connection) Then
                    ' Locks the players with the regular activity lock value with bit 32 flipped
                    ' by Xor; FreeLock uses the same value.
                    Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity() Xor 32, True, False)
                End If
                ' The base state change runs with student track recording off, and recording is
                ' switched on only afterwards.
                Session.Activity.RecordStudentTrack = False
                MyBase.SessionStateChanged(iState)
                Session.Activity.RecordStudentTrack = True

                ' GroupAudioActivate sets "STS/InterpreterUnmute" to False, so a pressed Mic
                ' override is applied again right after it.
                GroupAudioActivate(True, bRecOverride)
                'only activate controlling mic if tutor presses button
                If btnOverrideInterpreterMics.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                    MySTM.SetSessionProperty(Session, "STS/InterpreterUnmute", True, True)
                End If
                bRecOverride = False
            Case Enums.SessionStates.ssPause
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection

                If Model.RecordMasterTrack Then
                    MySTM.PlayerRecVoipStop(Session)
                End If
                ' Leaving the running state takes the tutor out of the delegate discussion. The
                ' toggle is reset to None and its handler is called, which then takes the leave
                ' branch.
                If btnJoinDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                    btnJoinDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.None
                    btnJoinDelegates_ButtonMouseClick(btnJoinDelegates)
                End If
                ' The override toggle stays pressed, but its property is set to False until
                ' ssStart sets it to True again.
                If btnOverrideInterpreterMics.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                    MySTM.RemoveSessionProperty(Session, "STS/InterpreterUnmute")
                    MySTM.SetSessionProperty(Session, "STS/InterpreterUnmute", False, True)
                End If
                ' A pause ends the delegate audio and sends the player Pause event instead of
                ' Stop.
                GroupAudioActivate(False, True)
                bRecOverride = True
                MyBase.SessionStateChanged(iState)
            Case Enums.SessionStates.ssHalt
                btnFreeLock.Enabled = is_connection
                btnReplay.Enabled = IsReplayPossible()
                btnStartActivity.Enabled = (is_connection AndAlso Session.Controller.GetAcceptedInterpretersCount > 0)
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                If Model.RecordMasterTrack Then
                    MySTM.PlayerRecVoipStop(Session)
                End If
                If btnJoinDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                    btnJoinDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.None
                    btnJoinDelegates_ButtonMouseClick(btnJoinDelegates)
                End If
                If btnOverrideInterpreterMics.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                    MySTM.RemoveSessionProperty(Session, "STS/InterpreterUnmute")
                    MySTM.SetSessionProperty(Session, "STS/InterpreterUnmute", False, True)
                End If
                GroupAudioActivate(False)
                bRecOverride = False
                MyBase.SessionStateChanged(iState)
        End Select

    End Sub
    ''' <summary>
    ''' Activating starts audio in the delegate session with mic and speaker unmuted, loopback 0 and
    ''' capture device 1. It sends the player Start event unless resuming, starts VoIP recording for
    ''' each interpreter, and unmutes delegates. Deactivating ends that audio, sends Pause or Stop,
    ''' and removes both mute properties.
    ''' </summary>
    Sub GroupAudioActivate(ByVal bActivate As Boolean, Optional ByVal bPause As Boolean = False)
        If bActivate Then
            MySTM.SetSessionProperty(Session, "STS/InterpreterUnmute", False, True)

            Dim pbag As New PropertyBag With {.Inherit = True}
            pbag.SetProperty(CMCCommonDefs.CMC_AUDIO_MIC_MUTE, False)
            pbag.SetProperty(CMCCommonDefs.CMC_AUDIO_SPEAKER_MUTE, False)
            pbag.SetProperty(CMCCommonDefs.CMC_AUDIO_STREAM_LOOPBACK, 0)
            pbag.SetProperty(CMCCommonDefs.CMC_AUDIO_STREAM_CAPTURE_DEVICE, 1)
            MySTM.Statemanager.AudioOperations.StartAudio(MySTM.Classroom, sesDelegates, pbag)

            If Not bPause Then
                MySTM.Statemanager.PlayerOperations.EventCall(MySTM.Classroom, Session.StmSession, TEventCall.Start)
            End If
            For Each user As clsUser In Session.Users.Values
                If user.STSRole = Role.Interpreter Then
                    MySTM.PlayerRecVoip(user.STMUser)
                End If
            Next

            MySTM.SetSessionProperty(Session, "STS/DelegateMute", False, True)
        Else
            MySTM.Statemanager.AudioOperations.EndAudio(MySTM.Classroom, sesDelegates)
            If bPause Then
                MySTM.Statemanager.PlayerOperations.EventCall(MySTM.Classroom, Me.Session.StmSession, TEventCall.Pause)
            Else
                MySTM.Statemanager.PlayerOperations.EventCall(MySTM.Classroom, Me.Session.StmSession, TEventCall.Stop)
            End If

            MySTM.RemoveSessionProperty(Session, "STS/DelegateMute")
            MySTM.RemoveSessionProperty(Session, "STS/InterpreterUnmute")
        End If
        If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("GroupAudioActivate/StartAudio returned")
    End Sub
    ''' <summary>
    ''' When the pause came from a call, Start and End stay disabled after the base handler has run.
    ''' </summary>
    Public Overrides Sub PauseActivity(ByVal bPause As Boolean)
        MyBase.PauseActivity(bPause)
        If Session.State = Enums.SessionStates.ssPause AndAlso Session.is_PausedByCall Then
            btnStartActivity.Enabled = False
            btnEndActivity.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Only the Start button text depends on the state; Init and Halt both show "Start".
    ''' </summary>
    Private Sub UpdateStateButtonTexts(ByVal iState As GUICommon.Enums.SessionStates)
        Select Case iState
            Case Enums.SessionStates.ssInit
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case Enums.SessionStates.ssStart
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case Enums.SessionStates.ssPause
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case Enums.SessionStates.ssHalt
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        End Select
    End Sub
    ''' <summary>
    ''' Start stays disabled while students are being picked and is enabled again on connection when
    ''' picking ends.
    ''' </summary>
    Friend Overrides Sub StudentSelectionStarted()
        MyBase.StudentSelectionStarted()
        btnStartActivity.Enabled = False
    End Sub
    Friend Overrides Sub StudentSelectionEnded()
        MyBase.StudentSelectionEnded()
        btnStartActivity.Enabled = is_connection
    End Sub
    Friend Overrides Sub AudioSourceChanged()
        MyBase.AudioSourceChanged()
    End Sub
    ''' <summary>
    ''' bEnable also requires a connection and an accepted interpreter. Start and End need both
    ''' selection toggles released, and End also needs Start or Pause. Selection is allowed only
    ''' when not running, and Join only when running. For example, connected with two accepted
    ''' interpreters in ssInit: Start, Select interpreters and Select delegates are on; End and Join
    ''' are off.
    ''' </summary>
    Private Sub EnableActivityControls(ByVal bEnable As Boolean)
        Dim bRunning As Boolean = Session.State = Enums.SessionStates.ssStart OrElse Session.State = Enums.SessionStates.ssPause
        bEnable = bEnable AndAlso is_connection AndAlso Session.Controller.GetAcceptedInterpretersCount > 0
        btnSelectInterpreters.ButtonRefresh()
        btnSelectDelegates.ButtonRefresh()
        btnStartActivity.Enabled = If(btnSelectDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.None AndAlso _
                                      btnSelectInterpreters.ButtonState = CmdButton.CmdButton.ButtonStateType.None, bEnable, False)
        btnEndActivity.Enabled = If(btnSelectDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.None AndAlso _
                                    btnSelectInterpreters.ButtonState = CmdButton.CmdButton.ButtonStateType.None, bRunning, False)
        lblInterpreterSelectHelp.Visible = (btnSelectInterpreters.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1)
        btnSelectInterpreters.Enabled = Not bRunning
        btnSelectDelegates.Enabled = Not bRunning
        btnJoinDelegates.Enabled = bRunning
        btnOverrideInterpreterMics.Enabled = is_connection AndAlso Session.Controller.GetAcceptedInterpretersCount() > 0
    End Sub

    ''' <summary>
    ''' A new student (role None) becomes Audience. A returning student's stored role is applied
    ''' again with None as the old role, so no teardown runs and a returning interpreter goes
    ''' through numbering like a fresh pick.
    ''' </summary>
    Friend Overrides Sub StudentJoinedSession(ByVal oStud As clsUser)
        MyBase.StudentJoinedSession(oStud)
        If oStud.STSRole = Role.None Then
            'new student
            ChangeStudentRole(oStud, Role.Audience, Role.None)
        Else
            'student re-rejoins session, retain state
            ChangeStudentRole(oStud, oStud.STSRole, Role.None)
        End If

        Select Case Session.State
            Case Enums.SessionStates.ssStart
            Case Enums.SessionStates.ssPause

            Case Enums.SessionStates.ssHalt
        End Select
        EnableActivityControls(True)
    End Sub
    ''' <summary>
    ''' Passing None with the current role removes delegate or interpreter membership and renumbers
    ''' the remaining interpreters before the role properties are removed.
    ''' </summary>
    Friend Overrides Sub StudentLeftSession(ByRef oStud As clsUser)
        MyBase.StudentLeftSession(oStud)
        ChangeStudentRole(oStud, Role.None, oStud.STSRole)
        oStud.RemoveSTMProperty("STS/Role", True)
        oStud.RemoveSTMProperty("STS/InterpreterNum", True)
        oStud.RemoveSTMProperty("STS/InterpreterLanquage", True)
        EnableActivityControls(True)
    End Sub

    ''' <summary>
    ''' When pressed, the tutor joins the delegate session and then its audio group. When released,
    ''' the tutor leaves in reverse order: audio group first, then session.
    ''' </summary>
    Private Sub btnJoinDelegates_ButtonMouseClick(ByVal sender As Object) Handles btnJoinDelegates.ButtonMouseClick
        If btnJoinDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
            MySTM.AddMeToSession(sesDelegates, True)
            MySTM.JoinAudioGroup(sesDelegates, True)
        Else
            MySTM.JoinAudioGroup(sesDelegates, False)
            MySTM.RemoveMeFromSession(sesDelegates, True)
        End If
    End Sub
    ''' <summary>
    ''' The property is removed and then set again in both branches, matching the pause and halt
    ''' handling.
    ''' </summary>
    Private Sub btnOverrideInterpreterMics_ButtonMouseClick(ByVal sender As System.Object) Handles btnOverrideInterpreterMics.ButtonMouseClick
        MySTM.RemoveSessionProperty(Session, "STS/InterpreterUnmute")
        If btnOverrideInterpreterMics.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
            MySTM.SetSessionProperty(Session, "STS/InterpreterUnmute", True, True)
        Else
            MySTM.SetSessionProperty(Session, "STS/InterpreterUnmute", False, True)
        End If
    End Sub
    ''' <summary>
    ''' The two selection toggles exclude each other. Pressing one releases the other and runs that
    ''' handler, passing the pressing button as sender so the handler does not call back. Pressed
    ''' means controls off, "Done" text and selection state set; released restores them and the
    ''' default cursor.
    ''' </summary>
    Private Sub btnSelectInterpreters_ButtonMouseClick(ByVal sender As Object) Handles btnSelectInterpreters.ButtonMouseClick
        If Not sender.Equals(btnSelectDelegates) Then
            If btnSelectDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                btnSelectDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.None
                btnSelectDelegates_ButtonMouseClick(btnSelectInterpreters)
            End If
        End If
        If btnSelectInterpreters.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
            EnableActivityControls(False)
            btnSelectInterpreters.ButtonText = LOCAL.Text("ACT_DISC_BTN_DONE", "Done")
            Session.StudentSelectionState = StudSelectionState.SelectInterpreters
        Else
            EnableActivityControls(True)
            btnSelectInterpreters.ButtonText = LOCAL.Text("ACT_STS_SELECT_INTERPRETERS", "Select interpreters")
            Session.StudentSelectionState = StudSelectionState.None
            APPVIEW.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub btnSelectDelegates_ButtonMouseClick(ByVal sender As Object) Handles btnSelectDelegates.ButtonMouseClick
        If Not sender.Equals(btnSelectInterpreters) Then
            If btnSelectInterpreters.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
                btnSelectInterpreters.ButtonState = CmdButton.CmdButton.ButtonStateType.None
                btnSelectInterpreters_ButtonMouseClick(btnSelectDelegates)
            End If
        End If
        If btnSelectDelegates.ButtonState = CmdButton.CmdButton.ButtonStateType.Favourite1 Then
            EnableActivityControls(False)
            btnSelectDelegates.ButtonText = LOCAL.Text("ACT_DISC_BTN_DONE", "Done")
            Session.StudentSelectionState = StudSelectionState.SelectDelegates
        Else
            EnableActivityControls(True)

            btnSelectDelegates.ButtonText = LOCAL.Text("ACT_STS_SELECT_DELEGATES", "Select delegates")
            Session.StudentSelectionState = StudSelectionState.None
            APPVIEW.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' From Start the click pauses. From Init or Halt it starts only when students are in the
    ''' session. From Pause it first ends active calls and then starts.
    ''' </summary>
    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As Object) Handles btnStartActivity.ButtonMouseClick
        Select Case Session.State
            Case Enums.SessionStates.ssStart
                Session.State = Enums.SessionStates.ssPause
            Case Enums.SessionStates.ssInit, Enums.SessionStates.ssHalt
                If IsStudentsInSession() Then
                    Session.State = Enums.SessionStates.ssStart
                End If
            Case Enums.SessionStates.ssPause
                EndActiveCalls()
                Session.State = Enums.SessionStates.ssStart
        End Select
    End Sub

    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As Object) Handles btnEndActivity.ButtonMouseClick

        Session.State = Enums.SessionStates.ssHalt

    End Sub
    ''' <summary>
    ''' Toggles "player_locked" between 0 and the same lock value used on start.
    ''' </summary>
    Private Sub FreeLock_ButtonMouseClick(ByVal sender As Object) Handles btnFreeLock.ButtonMouseClick
        If Session.GetSTMProperty("player_locked") Then
            Session.SetSTMProperty("player_locked", 0, True, False)
        Else
            Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity() Xor 32, True, False)
        End If
    End Sub
    ''' <summary>
    ''' Replay stops the player and then starts it again.
    ''' </summary>
    Private Sub btnReplay_ButtonMouseClick(ByVal sender As Object) Handles btnReplay.ButtonMouseClick
        MySTM.PlayerStop(Session, False)
        MySTM.PlayerStart(Session)
    End Sub
End Class
