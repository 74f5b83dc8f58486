' The classroom as the tutor has it once logged in: the program's state up to the tutor login
' (TutorState), connected to the state-manager stand-in, the classroom joined with its six
' sessions, the stand-in's students in the corridor. The state manager's answers are held and
' handed on by the test, so each step's answers have arrived when the test looks.
' The tests begin behind the licence check: the stand-in's last login answer ("login done") is
' where the program joins the classroom and asks for its licence, which the stand-in refuses. The
' test joins the classroom as that handler does, and the modules are set as a granted licence
' sets them; the licence is never asked for.
Imports System.Linq
Imports System.Threading
Imports Tutor400

''' <summary>Keeps what the state manager posts until Deliver hands it on, in order.</summary>
Public Class HeldEvents
    Inherits SynchronizationContext

    Private ReadOnly m_lstPosted As New List(Of Action)

    Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
        SyncLock m_lstPosted
            m_lstPosted.Add(Sub() d(state))
        End SyncLock
    End Sub

    ''' <summary>Hands on the first iCount held, in turn with what they post, or all until none is left.</summary>
    Public Sub Deliver(Optional ByVal iCount As Integer = Integer.MaxValue)
        Do While iCount > 0
            Dim oHeld As List(Of Action)
            SyncLock m_lstPosted
                oHeld = m_lstPosted.Take(iCount).ToList()
                m_lstPosted.RemoveRange(0, oHeld.Count)
            End SyncLock
            If oHeld.Count = 0 Then Return
            iCount -= oHeld.Count
            oHeld.ForEach(Sub(a) a())
        Loop
    End Sub

    ''' <summary>Drops the last one held.</summary>
    Public Sub HoldBackLast()
        SyncLock m_lstPosted
            m_lstPosted.RemoveAt(m_lstPosted.Count - 1)
        End SyncLock
    End Sub

End Class

Public Class ClassroomState
    Implements IDisposable

    Public Shared ReadOnly Events As New HeldEvents
    Private ReadOnly m_oTutor As TutorState

    Public Sub New()
        ' The state manager posts its answers to the context current when it starts.
        Dim oContext As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(Events)
        WindowsFormsSynchronizationContext.AutoInstall = False
        Try
            m_oTutor = New TutorState()
        Finally
            WindowsFormsSynchronizationContext.AutoInstall = True
            SynchronizationContext.SetSynchronizationContext(oContext)
        End Try
        ' The window takes its size as InitializeAppView gives it, so the classroom has room for icons.
        Model.Size = CType(Reach.Global("RegCURRENTUSER"), clsRegCurrentUser).AppSize
        Reach.Call(Model.View, "AppResize", FormWindowState.Normal, False)
        LogIn()
    End Sub

    ''' <summary>
    ''' Connects as InitializeAppView does. Of the answers (connected, server version, logging in,
    ''' logged in, login done) the last is not handed on: the test begins behind the licence check
    ''' there, joining the classroom as the login-done handler does and setting the modules as the
    ''' licence reply does for a Study 1200 licence.
    ''' </summary>
    Public Shared Sub LogIn()
        Model.ApplicationReadyToRocknRoll = True
        Assert.True(Reach.Call(MySTM, "Connect"))
        Events.HoldBackLast()
        Events.Deliver()
        MySTM.Statemanager.Interface.WhoAmI(Workstation.STMUser)
        MySTM.JoinCurrentUserToClassroomAsTutor()
        Events.Deliver()
        Model.ModuleInfo = 79 Or 1024 Or 2048
        Model.WhiteboardEnabled = True
        Model.VideoStreamingEnabled = True
        Model.Controller.CheckModuleLicenses()
        Events.Deliver()
    End Sub

    Public Shared ReadOnly Property Model As clsAppModel
        Get
            Return TutorState.Model
        End Get
    End Property

    Public Shared ReadOnly Property MySTM As clsSTMController
        Get
            Return CType(Reach.Global("MySTM"), clsSTMController)
        End Get
    End Property

    Public Shared ReadOnly Property Workstation As clsUser
        Get
            Return CType(Reach.Global("MYWORKSTATION"), clsUser)
        End Get
    End Property

    ''' <summary>The students waiting in the corridor, keyed by domain:number.</summary>
    Public Shared ReadOnly Property Corridor As SortedList
        Get
            Return MySTM.CorridorStudents
        End Get
    End Property

    ''' <summary>A left click on a button of the program's own kind.</summary>
    Public Shared Sub Press(ByVal oButton As Control)
        For Each sName As String In {"OnMouseDown", "OnMouseUp"}
            Reach.Call(oButton, sName, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Next
        Events.Deliver()
    End Sub

    ''' <summary>Lets the program's timers and windows run until bDone holds, for at most 10 seconds.</summary>
    Public Shared Sub WaitFor(ByVal bDone As Func(Of Boolean))
        Dim dEnd As Date = Now.AddSeconds(10)
        Do Until bDone() OrElse Now > dEnd
            Application.DoEvents()
            Events.Deliver()
            Thread.Sleep(20)
        Loop
        Assert.True(bDone())
    End Sub

    ''' <summary>The state sPath of a classroom, session or user in the state manager, or Nothing.</summary>
    Public Shared Function StateOf(ByVal oItem As Object, ByVal sPath As String) As Object
        Dim oState As STM.Objects.IStateList = CType(oItem, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(sPath)
        Return If(oState Is Nothing, Nothing, If(oState.Value, oState))
    End Function

    ''' <summary>The users of a classroom or session in the state manager.</summary>
    Public Shared Function UsersOf(ByVal oList As STM.Objects.IUserList) As List(Of STM.Objects.IUser)
        Return Enumerable.Range(0, oList.Count).Select(Function(i) oList.GetUserInterface(i)).ToList()
    End Function

    ''' <summary>
    ''' Takes every student waiting in the corridor into the active session with the corridor
    ''' window's Accept all, and gives back the accepted students.
    ''' </summary>
    Public Shared Function Students() As List(Of clsUser)
        MySTM.CorridorHidden = False
        CType(Reach.Get(MySTM, "fCorridor.btnAcceptAll"), Button).PerformClick()
        Events.Deliver()
        MySTM.CorridorHidden = True
        Return Model.UsersList.Values.Where(Function(u) u.Accepted).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oTutor.Dispose()
        Events.Deliver()
    End Sub

End Class
