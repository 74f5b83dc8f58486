' The classroom as the activity tests find it: the program's state as the start builds it
' (TutorState), the tutor logged in to the state-manager stand-in, the classroom and its six sessions
' made, and the stand-in's students accepted from the corridor into session A. The tests begin
' behind the licence check: the login that asks for the licence is not run; the stand-in is given
' the tutor's logged-in user as its Connect leaves it, the module licences are looked up as a
' granted licence goes on to do, and the program joins the classroom through its own calls.
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports Tutor400

Public Class ActivityClassroom
    Implements IDisposable

    Private Shared ReadOnly m_tMain As Type = GetType(clsAppModel).Assembly.GetType("Tutor400.modMain")
    Private Const ALL As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
    Private ReadOnly m_oState As New TutorState
    Private ReadOnly m_oQueue As New QueueContext

    Public Sub New()
        Dim oSM As STM.StateManager = STMController.Statemanager
        ' The stand-in posts its events to the context it is initialized on: here a queue that
        ' Pump runs.
        Dim oOld As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(m_oQueue)
        oSM.Initialize(TutorState.Model.View)
        SynchronizationContext.SetSynchronizationContext(oOld)

        ' Connected and logged in: the server's version told, the tutor's own user known.
        Run(STMController, "STM_eventServerVersion", oSM.Interface.Version)
        Dim oServer As Object = Field(oSM, "Server")
        Run(oServer, "Load")
        Dim oInfo As New STM.Objects.UserInfo With {.ComputerName = "TUTOR", .DnsName = "TUTOR", .UserName = "tutor", .IP = "127.0.0.1"}
        SetField(oSM, "OwnUser", Run(oServer, "NewUser", STM.Enums.UserType.Tutor, 0, "CLASSROOM", oInfo, TutorState.Model.AppType))
        Dim oMe As STM.Objects.IUser = Nothing
        oSM.Interface.WhoAmI(oMe)
        CType(m_tMain.GetField("MYWORKSTATION").GetValue(Nothing), clsUser).STMUser = oMe

        With TutorState.Model
            ' The window's size as Main reads it, laid out as InitializeAppView first lays it out.
            .Size = CType(Field(m_tMain.GetField("RegCURRENTUSER").GetValue(Nothing), "AppSize"), Size)
            Run(.View, "AppResize", .WinState, False)
            .ActiveSession = .Sessions("0")
            .ApplicationReadyToRocknRoll = True
            .Controller.CheckModuleLicenses()
        End With
        STMController.JoinCurrentUserToClassroomAsTutor()
        Pump()

        ' Accept all in the corridor.
        Dim oCorridor As Form = CType(Field(STMController, "fCorridor"), Form)
        Run(oCorridor, "AcceptStudents", CType(Field(oCorridor, "lstStudents"), ListView).Items)
        Pump()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oState.Dispose()
    End Sub

    Public Shared ReadOnly Property STMController As clsSTMController
        Get
            Return CType(m_tMain.GetField("MySTM").GetValue(Nothing), clsSTMController)
        End Get
    End Property

    ''' <summary>Runs the stand-in's events, and those they cause, until none is left.</summary>
    Public Sub Pump()
        m_oQueue.RunAll()
        Application.DoEvents()
    End Sub

    ''' <summary>A student's workstation sets one of its states, as the student's program does.</summary>
    Public Sub StudentSets(ByVal oStud As clsUser, ByVal sPath As String, ByVal oValue As Object)
        Dim oBag As New STM.Objects.PropertyBag
        oBag.SetProperty(sPath, oValue)
        STMController.Statemanager.CommonOperations.SetState(STMController.Classroom, oStud.STMUser, oBag)
        Pump()
    End Sub

#Region " The program's members, Friend and private ones too "

    Private Shared Function Member(ByVal oTarget As Object, ByVal sName As String) As MemberInfo
        Dim t As Type = oTarget.GetType()
        Do Until t Is Nothing
            Dim oMember As MemberInfo = CType(t.GetProperty(sName, ALL Or BindingFlags.DeclaredOnly), MemberInfo)
            If oMember Is Nothing Then oMember = t.GetField(sName, ALL Or BindingFlags.DeclaredOnly)
            If oMember IsNot Nothing Then Return oMember
            t = t.BaseType
        Loop
        Throw New MissingMemberException(oTarget.GetType().Name, sName)
    End Function

    Public Shared Function Field(ByVal oTarget As Object, ByVal sName As String) As Object
        Dim oMember As MemberInfo = Member(oTarget, sName)
        If TypeOf oMember Is PropertyInfo Then Return CType(oMember, PropertyInfo).GetValue(oTarget)
        Return CType(oMember, FieldInfo).GetValue(oTarget)
    End Function

    Public Shared Sub SetField(ByVal oTarget As Object, ByVal sName As String, ByVal oValue As Object)
        Dim oMember As MemberInfo = Member(oTarget, sName)
        If TypeOf oMember Is PropertyInfo Then CType(oMember, PropertyInfo).SetValue(oTarget, oValue) Else CType(oMember, FieldInfo).SetValue(oTarget, oValue)
    End Sub

    Public Shared Function Run(ByVal oTarget As Object, ByVal sName As String, ByVal ParamArray aArgs() As Object) As Object
        Dim t As Type = oTarget.GetType()
        Do Until t Is Nothing
            For Each oMethod As MethodInfo In t.GetMethods(ALL Or BindingFlags.DeclaredOnly)
                If oMethod.Name = sName AndAlso oMethod.GetParameters().Length = aArgs.Length Then Return oMethod.Invoke(oTarget, aArgs)
            Next
            t = t.BaseType
        Loop
        Throw New MissingMethodException(oTarget.GetType().Name, sName)
    End Function

#End Region

#Region " The tutor's hand "

    Private Shared ReadOnly m_lstWaiting As New List(Of System.Windows.Forms.Timer)

    ''' <summary>Stops waiting for the windows that did not show.</summary>
    Public Shared Sub ForgetWindows()
        For Each tmr As System.Windows.Forms.Timer In m_lstWaiting
            tmr.Dispose()
        Next
        m_lstWaiting.Clear()
    End Sub

    ''' <summary>
    ''' Clicks a button of the program's, by its field name, as the tutor does: once it is enabled
    ''' (an activity's panel rests for a second after each start, pause and end).
    ''' </summary>
    Public Shared Sub Click(ByVal oOwner As Object, ByVal sButton As String)
        Dim oButton As Control = CType(Field(oOwner, sButton), Control)
        Dim dEnd As Date = Now.AddSeconds(3)
        Do Until oButton.Enabled OrElse Now > dEnd
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Assert.True(oButton.Enabled, sButton & " is disabled")
        If TypeOf oButton Is CmdButton.CmdButton Then
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)
            Run(oButton, "OnMouseDown", e)
            Run(oButton, "OnMouseUp", e)
        ElseIf TypeOf oButton Is Button Then
            CType(oButton, Button).PerformClick()
        Else
            Run(oButton, "OnClick", EventArgs.Empty)
        End If
    End Sub

    ''' <summary>Does pAction to the next window that fits, once it shows: a dialog the next step opens.</summary>
    Public Shared Sub OnWindow(ByVal pFits As Func(Of Form, Boolean), ByVal pAction As Action(Of Form))
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        m_lstWaiting.Add(tmr)
        AddHandler tmr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Visible AndAlso pFits(o))
                                 If f Is Nothing Then Return
                                 tmr.Dispose()
                                 pAction(f)
                             End Sub
        tmr.Start()
    End Sub

    Public Shared Sub OnDialog(Of T As Form)(ByVal pAction As Action(Of T))
        OnWindow(Function(f) TypeOf f Is T, Sub(f) pAction(CType(f, T)))
    End Sub

    ''' <summary>Answers the next message box with its first button; its text goes to lstTexts.</summary>
    Public Shared Sub OnMessage(ByVal lstTexts As List(Of String))
        OnWindow(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f)
                                                                     lstTexts.Add(CStr(Field(f, "msgbox_text")))
                                                                     f.Controls.OfType(Of Button).First().PerformClick()
                                                                 End Sub)
    End Sub

#End Region

    Private Class QueueContext
        Inherits SynchronizationContext

        Private ReadOnly m_Queue As New Queue(Of Action)

        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            SyncLock m_Queue
                m_Queue.Enqueue(Sub() d(state))
            End SyncLock
        End Sub

        Public Sub RunAll()
            Do
                Dim a As Action
                SyncLock m_Queue
                    If m_Queue.Count = 0 Then Return
                    a = m_Queue.Dequeue()
                End SyncLock
                a()
            Loop
        End Sub
    End Class

End Class
