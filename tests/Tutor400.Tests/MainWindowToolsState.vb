' The classroom as the tutor finds it once the licence is granted, for the tests of the main
' window's Tools, Help and hidden menus, the corridor and the selection of students. The licence
' check stays as it is: the tutor's login handler asks the licence service at login (LOGIN_DONE)
' and the stand-in refuses. These tests begin behind that check: TutorState builds the program as
' Main does, the rest of InitializeAppView follows, and the state manager stand-in is connected
' while the tutor's login handler is detached. Then the tutor's own handlers and calls that the
' login and a granted licence run are called in their order: connected, server version, module
' licences, joining the classroom as tutor (which brings the sessions and the corridor's students),
' the licence's seat count in the corridor and the ready status.
Imports System.Reflection
Imports Tutor400

Public NotInheritable Class ClassroomBehindLicence
    Implements IDisposable

    Private Const ALL As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly m_oState As TutorState

    ''' <summary>The main window shows when bShow, before the connection as at the program's start.</summary>
    Public Sub New(Optional ByVal bShow As Boolean = False)
        m_oState = New TutorState
        Dim oModel As clsAppModel = TutorState.Model
        oModel.Size = New Size(1100, 800)
        oModel.Location = New Point(0, 0)
        TutorState.Friendly(oModel.View, "AppResize", FormWindowState.Normal, False)
        TutorState.Friendly(oModel.Controller, "CultureChanged")
        clsAppController.PopulateStudents()
        oModel.ActiveSession = oModel.Sessions(oModel.ActiveSessionID)
        If bShow Then oModel.View.Show()

        Dim oSTM As clsSTMController = STMController
        Dim pLogin As PropertyInfo = GetType(clsSTMController).GetProperty("m_iSTM", ALL)
        pLogin.SetValue(oSTM, Nothing)
        TutorState.Friendly(oSTM, "Connect")
        Pump(Function() False, 200)
        pLogin.SetValue(oSTM, Manager.Interface.Events)

        Dim oMe As STM.Objects.IUser = Nothing
        Manager.Interface.WhoAmI(oMe)
        TutorState.Friendly(oSTM, "STM_eventConnected", oMe, False)
        TutorState.Friendly(oSTM, "STM_eventServerVersion", Manager.Interface.Version)
        oModel.Controller.CheckModuleLicenses()
        oModel.ApplicationReadyToRocknRoll = True
        [Global](Of clsUser)("MYWORKSTATION").STMUser = oMe
        oSTM.JoinCurrentUserToClassroomAsTutor()
        Pump(Function() oModel.Connected AndAlso oSTM.CorridorStudents.Count = 4, 10000)

        CType(Field(oSTM, "fCorridor"), frmCorridor).LicenseUsersCountChanged(10, 10)
        TutorState.Friendly(oModel.View, "BasicModuleValidated")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oState.Dispose()
    End Sub

    Public Shared Function [Global](Of T)(ByVal sName As String) As T
        Return CType(GetType(clsAppModel).Assembly.GetType("Tutor400.modMain").GetField(sName).GetValue(Nothing), T)
    End Function

    Public Shared ReadOnly Property STMController As clsSTMController
        Get
            Return [Global](Of clsSTMController)("MySTM")
        End Get
    End Property

    ''' <summary>The state manager stand-in behind the tutor's controller.</summary>
    Public Shared ReadOnly Property Manager As STM.StateManager
        Get
            Return CType(Field(STMController, "m_STM"), STM.StateManager)
        End Get
    End Property

    ''' <summary>A private field, or a WithEvents field's property.</summary>
    Public Shared Function Field(ByVal oTarget As Object, ByVal sName As String) As Object
        Dim fi As FieldInfo = oTarget.GetType().GetField(sName, ALL)
        If fi Is Nothing Then Return oTarget.GetType().GetProperty(sName, ALL).GetValue(oTarget)
        Return fi.GetValue(oTarget)
    End Function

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
