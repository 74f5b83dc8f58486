' The classroom that the session files, block applications, homework, program launch and video
' stream windows work on: the program's state up to the tutor login (TutorState), connected to the
' state-manager stand-in, the classroom joined with its six sessions and the stand-in's four
' students accepted from the corridor into session A. The stand-in's answers are held here and
' handed on by the test on its own thread.
' The tests begin behind the licence check: the stand-in's last login answer ("login done") is
' where the program joins the classroom and asks for its licence, which the stand-in refuses. That
' answer is not handed on; the classroom is joined as its handler does, and the licence is never
' asked for.
Imports System.IO
Imports System.Threading
Imports Tutor400

Public Class ScreensClassroom
    Implements IDisposable

    Public Shared ReadOnly Events As New HeldEvents
    Private ReadOnly m_oTutor As TutorState
    ''' <summary>The tutor's folder (the anonymous tutor's file) and the session files below it.</summary>
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "screens-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        m_oTutor = New TutorState()
        Dim oSTM As clsSTMController = ClassroomState.MySTM
        ' As Main sets them before the window starts.
        ClassroomState.Workstation.ID = CInt(Reach.Global("MYWORKSTATION_ID"))
        With TutorState.Model
            .Size = CType(Reach.Global("RegCURRENTUSER"), clsRegCurrentUser).AppSize
            .FileLaunchMode = CType(Reach.Global("APPSETTINGS"), clsAppSettings).FileLaunchMode
            .AlwaysShare = CType(Reach.Global("APPSETTINGS"), clsAppSettings).AlwaysShare
            .TutorConfPath = Folder
            .AnonymousTutor = True
        End With
        ' The state manager posts its answers to the context current when it starts; the forms
        ' made before put Windows Forms' own in place, so it starts again with the test's.
        Dim oContext As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(Events)
        oSTM.Statemanager.Initialize(Nothing)
        SynchronizationContext.SetSynchronizationContext(oContext)
        TutorState.Model.ApplicationReadyToRocknRoll = True
        Reach.Call(oSTM, "Connect")
        ' Connected, server version, logging in, logged in; login done is the last.
        Events.HoldBackLast()
        Events.Deliver()
        oSTM.Statemanager.Interface.WhoAmI(ClassroomState.Workstation.STMUser)
        oSTM.JoinCurrentUserToClassroomAsTutor()
        Events.Deliver()
        ' The corridor's Accept all places the students in the classroom the main window lays out.
        Reach.Call(TutorState.Model.View, "AppResize", FormWindowState.Normal, False)
        TutorState.Model.ActiveSession = TutorState.Model.Sessions("0")
        Reach.Call(Reach.Get(oSTM, "fCorridor"), "btnAcceptAll_Click", Nothing, EventArgs.Empty)
        Events.Deliver()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oTutor.Dispose()
        Events.Deliver()
        Directory.Delete(Folder, True)
    End Sub

End Class
