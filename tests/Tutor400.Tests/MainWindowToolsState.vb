' The classroom as the tutor finds it once the licence is granted, for the tests of the main
' window's Tools, Help and hidden menus, the corridor and the selection of students. The licence
' check stays as it is: the tutor's login handler asks the licence service at login (LOGIN_DONE)
' and the stand-in refuses. These tests begin behind that check: TutorState builds the program as
' Main does, the rest of InitializeAppView follows, and the state manager stand-in is connected
' while the tutor's login handler is detached. Then the tutor's own handlers and calls that the
' login and a granted licence run are called in their order: connected, server version, module
' licences, joining the classroom as tutor (which brings the sessions and the corridor's students),
' the licence's seat count in the corridor and the ready status.
Imports Tutor400

Public NotInheritable Class ClassroomBehindLicence
    Implements IDisposable

    Private ReadOnly m_oState As TutorState

    ''' <summary>The main window shows when bShow, before the connection as at the program's start.</summary>
    Public Sub New(Optional ByVal bShow As Boolean = False)
        m_oState = New TutorState
        Dim oModel As clsAppModel = TutorState.Model
        oModel.Size = New Size(1100, 800)
        oModel.Location = New Point(0, 0)
        Reach.Call(oModel.View, "AppResize", FormWindowState.Normal, False)
        Reach.Call(oModel.Controller, "CultureChanged")
        clsAppController.PopulateStudents()
        oModel.ActiveSession = oModel.Sessions(oModel.ActiveSessionID)
        If bShow Then oModel.View.Show()

        Dim oSTM As clsSTMController = ClassroomState.MySTM
        Reach.Set(oSTM, "m_iSTM", Nothing)
        Reach.Call(oSTM, "Connect")
        Pump(Function() False, 200)
        Reach.Set(oSTM, "m_iSTM", oSTM.Statemanager.Interface.Events)

        Dim oMe As STM.Objects.IUser = Nothing
        oSTM.Statemanager.Interface.WhoAmI(oMe)
        Reach.Call(oSTM, "STM_eventConnected", oMe, False)
        Reach.Call(oSTM, "STM_eventServerVersion", oSTM.Statemanager.Interface.Version)
        oModel.Controller.CheckModuleLicenses()
        oModel.ApplicationReadyToRocknRoll = True
        ClassroomState.Workstation.STMUser = oMe
        oSTM.JoinCurrentUserToClassroomAsTutor()
        Pump(Function() oModel.Connected AndAlso oSTM.CorridorStudents.Count = 4, 10000)

        CType(Reach.Get(oSTM, "fCorridor"), frmCorridor).LicenseUsersCountChanged(10, 10)
        Reach.Call(oModel.View, "BasicModuleValidated")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oState.Dispose()
    End Sub

    ''' <summary>Lets the posted state manager events and window messages run until bDone or the time is up.</summary>
    Public Shared Sub Pump(ByVal bDone As Func(Of Boolean), ByVal iMilliseconds As Integer)
        Dim dEnd As Date = Now.AddMilliseconds(iMilliseconds)
        Do
            Application.DoEvents()
            If bDone() Then Return
            Threading.Thread.Sleep(10)
        Loop Until Now > dEnd
    End Sub

End Class
