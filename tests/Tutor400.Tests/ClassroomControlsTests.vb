' The bar below the classroom as the tutor uses it once logged in (behind the licence check, see
' ClassroomState): each All or Session button is clicked on the bar, the screen it opens is used
' through its own buttons, and what the students get is read in the state-manager stand-in.
Imports System.Linq
Imports GUICommon
Imports Tutor400
Imports Tutor400.Tests.ClassroomState

<Collection("Tutor400")>
Public Class ClassroomControlsTests
    Implements IClassFixture(Of ClassroomState), IDisposable

    Private ReadOnly m_oStudents As List(Of clsUser)

    Public Sub New(ByVal oState As ClassroomState)
        Model.ActiveSession = Model.Sessions("0")
        m_oStudents = Students()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oForm As Form In Application.OpenForms.OfType(Of Form).Where(Function(f) TypeOf f Is frmChatView OrElse TypeOf f Is frmStudMessage OrElse TypeOf f Is frmShutdown).ToList()
            oForm.Close()
        Next
        Events.Deliver()
    End Sub

    Private Shared Function Bar(ByVal sButton As String) As Control
        Return CType(Reach.Get(Model.ClassroomControls, "m_oView." & sButton), Control)
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>The next dialog that opens is answered with the button whose text starts with sButton, after bBefore runs on it.</summary>
    Private Shared Sub Answer(ByVal sButton As String, Optional ByVal bBefore As Action(Of Form) = Nothing)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim oDialog As Form = Application.OpenForms.OfType(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                 If oDialog Is Nothing OrElse Not oDialog.Modal Then Return
                                 tmr.Dispose()
                                 If bBefore IsNot Nothing Then bBefore(oDialog)
                                 Dim oControls As New Stack(Of Control)({oDialog})
                                 Do While oControls.Count > 0
                                     Dim oControl As Control = oControls.Pop()
                                     Dim sText As String = If(TypeOf oControl Is CmdButton.CmdButton, CType(oControl, CmdButton.CmdButton).ButtonText, oControl.Text).Replace("&", "")
                                     If oControl IsNot oDialog AndAlso sText.StartsWith(sButton) Then
                                         If TypeOf oControl Is Button Then CType(oControl, Button).PerformClick() Else Press(oControl)
                                         Return
                                     End If
                                     For Each oChild As Control In oControl.Controls
                                         oControls.Push(oChild)
                                     Next
                                 Loop
                             End Sub
        tmr.Start()
    End Sub

    <Fact>
    Public Sub CallButtonsLetTheTutorSpeakToTheSessionOrTheWholeClassUntilClickedAgain()
        Press(Bar("btnSessionCall"))
        Assert.True(Model.ActiveSession.is_session_call())
        Assert.Same(Workstation.STMUser, StateOf(m_oStudents(0).STMUser, "Audio/Tutor"))
        ' The call buttons rest while the state manager switches the audio.
        Assert.False(Bar("btnSessionCall").Enabled)
        WaitFor(Function() Bar("btnSessionCall").Enabled)
        Press(Bar("btnSessionCall"))
        Assert.False(Model.ActiveSession.is_session_call())

        WaitFor(Function() Bar("btnAllCall").Enabled)
        Press(Bar("btnAllCall"))
        Assert.True(Model.Sessions.Values.All(Function(s) s.is_session_call()))
        WaitFor(Function() Bar("btnAllCall").Enabled)
        Press(Bar("btnAllCall"))
        Assert.False(Model.Sessions.Values.Any(Function(s) s.is_session_call()))
    End Sub

    <Fact>
    Public Sub ChatSendsAndClearsTheTextOfTheWholeClassOrTheActiveSession()
        Press(Bar("btnAllChat"))
        Dim fChat As frmChatView = OpenForm(Of frmChatView)()
        CType(Reach.Get(fChat, "txtInput"), RichTextBox).Text = "Page 12, please"
        Press(CType(Reach.Get(fChat, "btnSend"), Control))
        For Each oStud As clsUser In m_oStudents
            Assert.Equal("Page 12, please", CType(StateOf(oStud.STMUser, "Received/ChatMessage"), GUIMessages.ChatMessage).Message)
        Next
        Dim txtSession As RichTextBox = CType(CType(Reach.Get(fChat, "m_colTextboxes"), SortedList)("0"), RichTextBox)
        Assert.Contains("Page 12, please", txtSession.Text)
        ' Another session's chat turned off, as the telephone activity does, leaves this history.
        fChat.DisableSessionChat(Model.Sessions("1"))
        Assert.Contains("Page 12, please", txtSession.Text)

        Press(CType(Reach.Get(fChat, "btnClear"), Control))
        Assert.Equal(GUIMessages.ChatMessage.ChatMessageType.ClearContent, CType(StateOf(m_oStudents(0).STMUser, "Received/ChatMessage"), GUIMessages.ChatMessage).Type)
        Assert.Equal("", txtSession.Text)

        ' The Session button chats with the active session's students alone.
        Model.ActiveSession = Model.Sessions("1")
        Press(Bar("btnSessionChat"))
        CType(Reach.Get(fChat, "txtInput"), RichTextBox).Text = "Session B only"
        Press(CType(Reach.Get(fChat, "btnSend"), Control))
        Assert.False(m_oStudents.Any(Function(s) CType(StateOf(s.STMUser, "Received/ChatMessage"), GUIMessages.ChatMessage).Message = "Session B only"))
    End Sub

    <Fact>
    Public Sub ClosingAChatTheStudentsMayUseAsksWhatToStop()
        Press(Bar("btnAllChat"))
        Dim fChat As frmChatView = OpenForm(Of frmChatView)()
        Press(CType(Reach.Get(fChat, "btnEnableChat"), Control))
        Assert.True(CBool(MySTM.GetClassroomProperty("chat_enabled")))
        CType(Reach.Get(fChat, "txtInput"), RichTextBox).Text = "See you"
        Press(CType(Reach.Get(fChat, "btnSend"), Control))

        Answer("Cancel")
        Press(CType(Reach.Get(fChat, "btnClose"), Control))
        Assert.False(fChat.IsDisposed)

        ' Applied as offered: chatting stops, the students' chat views close, the history goes.
        Answer("Apply")
        Press(CType(Reach.Get(fChat, "btnClose"), Control))
        Assert.True(fChat.IsDisposed)
        Assert.False(CBool(MySTM.GetClassroomProperty("chat_enabled")))
        Assert.False(CBool(MySTM.GetClassroomProperty("UserInterface/Chat")))
        Assert.Equal(GUIMessages.ChatMessage.ChatMessageType.ClearContent, CType(StateOf(m_oStudents(0).STMUser, "Received/ChatMessage"), GUIMessages.ChatMessage).Type)
        Press(Bar("btnAllChat"))
        Assert.Equal("", CType(CType(Reach.Get(OpenForm(Of frmChatView)(), "m_colTextboxes"), SortedList)("0"), RichTextBox).Text)
    End Sub

    <Fact>
    Public Sub MessageGoesToTheStudentsScreens()
        Press(Bar("btnAllMessages"))
        Dim fMessage As frmStudMessage = OpenForm(Of frmStudMessage)()
        CType(Reach.Get(fMessage, "txtMessage"), RichTextBox).Text = "Test starts in 5 minutes"
        Press(CType(Reach.Get(fMessage, "btnSend"), Control))
        For Each oStud As clsUser In m_oStudents
            Assert.Equal("Test starts in 5 minutes", StateOf(oStud.STMUser, "Message/Tutor/Text"))
        Next
    End Sub

    ''' <summary>With the window kept open, Enter sends the message and leaves the box empty for the next one.</summary>
    <Fact>
    Public Sub EnterSendsTheMessageAndLeavesTheBoxEmpty()
        Press(Bar("btnAllMessages"))
        Dim fMessage As frmStudMessage = OpenForm(Of frmStudMessage)()
        CType(Reach.Get(fMessage, "chkCloseWin"), CheckBox).Checked = False
        Dim txtMessage As RichTextBox = CType(Reach.Get(fMessage, "txtMessage"), RichTextBox)
        txtMessage.Text = "Break"
        ' The key as it comes: WM_KEYDOWN, then WM_CHAR.
        For Each iMsg As Integer In {&H100, &H102}
            Reach.Call(txtMessage, "WndProc", System.Windows.Forms.Message.Create(txtMessage.Handle, iMsg, New IntPtr(Keys.Enter), IntPtr.Zero))
        Next
        Events.Deliver()
        Assert.Equal("Break", StateOf(m_oStudents(0).STMUser, "Message/Tutor/Text"))
        Assert.Equal("", txtMessage.Text)
    End Sub

    <Fact>
    Public Sub ShutdownIsRecordedOnTheStudentsOnceConfirmed()
        Press(Bar("btnSessionPCControls"))
        Dim fShutdown As frmShutdown = OpenForm(Of frmShutdown)()
        Assert.Contains(Model.ActiveSession.Label, CType(Reach.Get(fShutdown, "lblCaption"), Label).Text)
        Answer("No")
        Press(CType(Reach.Get(fShutdown, "btnShutdown"), Control))
        Assert.Null(StateOf(m_oStudents(0).STMUser, "Workstation/Exit"))

        Answer("Yes")
        Press(CType(Reach.Get(fShutdown, "btnShutdown"), Control))
        For Each oStud As clsUser In m_oStudents
            Assert.Equal(CMCCommon.CMCCommonDefs.RROBJ_WKSEXITMETHOD_NAME_SHUTDOWN, StateOf(oStud.STMUser, "Workstation/Exit"))
        Next
        Assert.True(fShutdown.IsDisposed)
    End Sub

    <Fact>
    Public Sub TimerCountsTheActiveSessionDown()
        Press(Bar("btnSessionTimer"))
        Dim oTimer As clsActivityTimer = Model.ActiveSession.SessionTimer
        WaitFor(Function() Reach.Get(oTimer.View, "btnStart") IsNot Nothing)
        Press(CType(Reach.Get(oTimer.View, "btnStart"), Control))
        Assert.True(oTimer.CountDown)
        Assert.Equal(TimeSpan.FromMinutes(30), oTimer.EndTimerAfter)
        Press(CType(Reach.Get(oTimer.View, "btnStart"), Control))
        Assert.False(oTimer.CountDown)
    End Sub

    <Fact>
    Public Sub ScreenWebAndWhiteboardButtonsStartAndStopThemInTheActiveSession()
        ' Session F has no students, so no thumbnail view waits for a screen.
        Model.ActiveSession = Model.Sessions("5")
        Dim oSes As clsSession = Model.ActiveSession
        For Each oButton As KeyValuePair(Of String, Func(Of Boolean)) In {
                New KeyValuePair(Of String, Func(Of Boolean))("btnSessionScreenControls", Function() oSes.is_thumbnail()),
                New KeyValuePair(Of String, Func(Of Boolean))("btnSessionWebBrowser", Function() oSes.is_externalapp(etUtilType.BROWSER)),
                New KeyValuePair(Of String, Func(Of Boolean))("btnSessionWhiteBoard", Function() oSes.is_whiteboard())}
            Press(Bar(oButton.Key))
            WaitFor(oButton.Value)
            Press(Bar(oButton.Key))
            WaitFor(Function() Not oButton.Value.Invoke())
        Next
    End Sub

    <Fact>
    Public Sub WebBrowserAndWhiteboardOfTheWholeClassOpenInEverySession()
        Press(Bar("btnAllWebBrowser"))
        Press(Bar("btnAllWhiteBoard"))
        WaitFor(Function() Model.Sessions.Values.All(Function(s) s.is_externalapp(etUtilType.BROWSER) AndAlso s.is_whiteboard()))
        Assert.True(m_oStudents.All(Function(s) StateOf(s.STMUser, "ExternalApp/Browser/1") IsNot Nothing))
        Press(Bar("btnAllWebBrowser"))
        Press(Bar("btnAllWhiteBoard"))
        WaitFor(Function() Not Model.Sessions.Values.Any(Function(s) s.is_externalapp(etUtilType.BROWSER) OrElse s.is_whiteboard()))
    End Sub

    <Fact>
    Public Sub WebOfTheWholeClassAndWhiteboardOfTheSessionStartedTogetherEachReachTheirOwnTarget()
        Press(Bar("btnAllWebBrowser"))
        Press(Bar("btnSessionWhiteBoard"))
        WaitFor(Function() Model.Sessions.Values.All(Function(s) s.is_externalapp(etUtilType.BROWSER)) AndAlso Model.ActiveSession.is_whiteboard())
        Assert.False(Model.Sessions.Values.Any(Function(s) s IsNot Model.ActiveSession AndAlso s.is_whiteboard()))
        Press(Bar("btnAllWebBrowser"))
        Press(Bar("btnSessionWhiteBoard"))
        WaitFor(Function() Not Model.Sessions.Values.Any(Function(s) s.is_externalapp(etUtilType.BROWSER) OrElse s.is_whiteboard()))
    End Sub

    <Fact>
    Public Sub HomeworkButtonOpensTheHomeworkOfTheActiveSession()
        Press(Bar("btnSessionHomeWork"))
        Assert.Same(Model.ActiveSession, Model.HomeWorkTarget)
        Assert.True(Model.Controller.HomeWorkView.Visible)
        Model.Controller.HomeWorkView.Close()
    End Sub

    <Fact>
    Public Sub PollAndFeedbackAreSwitchedOnAndOff()
        Press(Bar("btnPollQuery"))
        Assert.Equal(True, StateOf(Workstation.STMUser, "PollQuery"))
        Press(Bar("btnPollQuery"))
        Assert.Null(StateOf(Workstation.STMUser, "PollQuery"))

        Dim bFeedback As Boolean = Model.FeedbackEnabled
        Press(Bar("btnStudFeedback"))
        Assert.NotEqual(bFeedback, Model.FeedbackEnabled)
        Assert.Equal(0, StateOf(m_oStudents(0).STMUser, "follow_status"))
        Press(Bar("btnStudFeedback"))
        Assert.Equal(bFeedback, Model.FeedbackEnabled)
    End Sub

    <Fact>
    Public Sub VolumeFollowsTheScaleAndMuteKeepsItForUnmuting()
        Dim lblScale As Label = CType(Bar("lblVolScale"), Label)
        Dim picMute As PictureBox = CType(Bar("picMute"), PictureBox)
        Dim oVolume As Func(Of Object) = Function() StateOf(Workstation.STMUser, "mixer/waveoutmixRvolume")
        Reach.Call(lblScale, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, lblScale.Width - 1, 2, 0))
        Assert.Equal(100, oVolume())
        Reach.Call(lblScale, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 2, 0))
        Assert.Equal(0, oVolume())
        Reach.Call(lblScale, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, lblScale.Width \ 2, 2, 0))
        Dim iVolume As Integer = CInt(oVolume())
        Assert.InRange(iVolume, 40, 60)

        Reach.Call(picMute, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
        Assert.Equal(0, oVolume())
        Reach.Call(picMute, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
        Assert.Equal(iVolume, oVolume())
    End Sub

End Class
