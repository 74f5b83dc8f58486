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
Imports System.Reflection
Imports System.Threading
Imports Tutor400

''' <summary>Keeps what the state manager posts until Deliver hands it on, in order.</summary>
Public Class ScreensEvents
    Inherits SynchronizationContext

    Private ReadOnly m_oQueue As New List(Of Action)

    Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
        SyncLock m_oQueue
            m_oQueue.Add(Sub() d(state))
        End SyncLock
    End Sub

    ''' <summary>Hands on what is held and what that posts in turn; the last iDropLast held now are dropped.</summary>
    Public Sub Deliver(Optional ByVal iDropLast As Integer = 0)
        Do
            Dim oHeld As List(Of Action)
            SyncLock m_oQueue
                oHeld = New List(Of Action)(m_oQueue)
                m_oQueue.Clear()
            End SyncLock
            If oHeld.Count = 0 Then Return
            oHeld.RemoveRange(oHeld.Count - iDropLast, iDropLast)
            iDropLast = 0
            oHeld.ForEach(Sub(a) a())
            Application.DoEvents()
        Loop
    End Sub

End Class

Public Class ScreensClassroom
    Implements IDisposable

    Public Shared ReadOnly Events As New ScreensEvents
    Private ReadOnly m_oTutor As TutorState
    ''' <summary>The tutor's folder (the anonymous tutor's file) and the session files below it.</summary>
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "screens-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        m_oTutor = New TutorState()
        ' As Main sets them before the window starts.
        Workstation.ID = CInt([Global]("MYWORKSTATION_ID"))
        With TutorState.Model
            .Size = CType([Global]("RegCURRENTUSER"), clsRegCurrentUser).AppSize
            .FileLaunchMode = CType([Global]("APPSETTINGS"), clsAppSettings).FileLaunchMode
            .AlwaysShare = CType([Global]("APPSETTINGS"), clsAppSettings).AlwaysShare
            .TutorConfPath = Folder
            .AnonymousTutor = True
        End With
        ' The state manager posts its answers to the context current when it starts; the forms
        ' made before put Windows Forms' own in place, so it starts again with the test's.
        Dim oContext As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(Events)
        STM.Statemanager.Initialize(Nothing)
        SynchronizationContext.SetSynchronizationContext(oContext)
        TutorState.Model.ApplicationReadyToRocknRoll = True
        TutorState.Friendly(STM, "Connect")
        ' Connected, server version, logging in, logged in; login done is the last.
        Events.Deliver(iDropLast:=1)
        STM.Statemanager.Interface.WhoAmI(Workstation.STMUser)
        STM.JoinCurrentUserToClassroomAsTutor()
        Events.Deliver()
        ' The corridor's Accept all places the students in the classroom the main window lays out.
        TutorState.Friendly(TutorState.Model.View, "AppResize", FormWindowState.Normal, False)
        TutorState.Model.ActiveSession = TutorState.Model.Sessions("0")
        TutorState.Friendly(Field(STM, "fCorridor"), "btnAcceptAll_Click", Nothing, EventArgs.Empty)
        Events.Deliver()
    End Sub

    Public Shared ReadOnly Property STM As clsSTMController
        Get
            Return CType([Global]("MySTM"), clsSTMController)
        End Get
    End Property

    Public Shared ReadOnly Property Workstation As clsUser
        Get
            Return CType([Global]("MYWORKSTATION"), clsUser)
        End Get
    End Property

    Public Shared Function [Global](ByVal sName As String) As Object
        Return GetType(clsAppModel).Assembly.GetType("Tutor400.modMain").GetField(sName).GetValue(Nothing)
    End Function

    ''' <summary>A field of the program's object, by name, whatever its access (WithEvents ones too).</summary>
    Public Shared Function Field(ByVal oTarget As Object, ByVal sName As String) As Object
        Dim t As Type = oTarget.GetType()
        Do
            For Each sField As String In {sName, "_" & sName}
                Dim f As FieldInfo = t.GetField(sField, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                If f IsNot Nothing Then Return f.GetValue(oTarget)
            Next
            t = t.BaseType
        Loop
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oTutor.Dispose()
        Events.Deliver()
        Directory.Delete(Folder, True)
    End Sub

End Class
