' Tutor400 as it starts. The start runs as the program itself, in its own process with its own home
' folder: it connects to the state-manager stand-in, builds its six sessions, finds the stand-in's
' students in the corridor and shows the licence stand-in's refusal. The tutor and class files are
' read and written in this process by the program's own procedures, once the state is built as Main
' and InitializeAppView build it before the tutor logs in.
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Tutor400

<Collection("Tutor400")>
Public Class StartTests
    Implements IClassFixture(Of TutorState), IDisposable

    Private ReadOnly m_sDir As String = Path.Combine(Path.GetTempPath(), "tutor400-" & Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal oState As TutorState)
        Directory.CreateDirectory(m_sDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_sDir, True)
    End Sub

    <Fact>
    Public Sub StartsConnectedWithSixSessionsAndTheCorridorThenShowsTheLicenceRefusal()
        Dim oInfo As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tutor400.exe")) With {.UseShellExecute = False}
        oInfo.EnvironmentVariables("HOME") = m_sDir
        Dim sLog As String = ""
        Using oTutor As Process = Process.Start(oInfo)
            Try
                Dim dEnd As Date = Now.AddSeconds(90)
                Do Until sLog.Contains("Viewing license failed message") OrElse oTutor.HasExited OrElse Now > dEnd
                    Threading.Thread.Sleep(250)
                    sLog = ReadLog()
                Loop
                ' The refusal dialog waits for the teacher.
                Assert.False(oTutor.HasExited, sLog)
            Finally
                If Not oTutor.HasExited Then oTutor.Kill()
                oTutor.WaitForExit()
            End Try
        End Using
        Dim sSettings As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pridelio", "Study", "Tutor")
        Assert.True(File.Exists(Path.Combine(sSettings, "Tutors", "Anonymous.TCF")))
        Assert.Contains("-> ServerVersion             3.1", sLog)
        Assert.Contains("Tutor promoted", sLog)
        Assert.Equal(6, Regex.Matches(sLog, "<- CreateSession ").Count)
        Assert.Equal(4, Regex.Matches(sLog, "Student added to corridor").Count)
        Assert.Contains("Action: ListAvailableSwids  Result: NoLicense", sLog)
    End Sub

    Private Function ReadLog() As String
        Dim sLogs As String = Path.Combine(m_sDir, ".local", "share", "Pridelio", "Logs")
        If Not Directory.Exists(sLogs) Then Return ""
        Dim sText As String = ""
        For Each sFile As String In Directory.GetFiles(sLogs)
            Using oReader As New StreamReader(New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                sText &= oReader.ReadToEnd()
            End Using
        Next
        Return sText
    End Function

    <Fact>
    Public Sub TutorFileGivesBackTheTutorAndAnOutOfRangeScanOrderFallsBack()
        Dim sFile As String = Path.Combine(m_sDir, "Ann.TCF")
        TutorState.Model.AnonymousTutor = False
        TutorState.Model.TutorPreference = New clsTutorPreferencies With {.Name = "Ann", .ClassDirectory = m_sDir, .LastClass = "3A", .AutoScanInterval = 30, .AutoScanOrder = 99}
        Assert.True(TutorState.Run("WriteTutorConfigFile", sFile))

        TutorState.Model.TutorPreference = New clsTutorPreferencies
        TutorState.Run("ReadTutorConfigFile", sFile)
        With TutorState.Model.TutorPreference
            Assert.Equal({"Ann", m_sDir, "3A"}, {.Name, .ClassDirectory, .LastClass})
            Assert.Equal(30, .AutoScanInterval)
            Assert.Equal(1, .AutoScanOrder)
        End With
    End Sub

    ''' <summary>A tutor file whose scan interval is empty is read with that setting falling back.</summary>
    <Fact>
    Public Sub TutorFileWithAnEmptyScanIntervalIsReadWithItFallingBack()
        Dim sFile As String = Path.Combine(m_sDir, "Bo.TCF")
        TutorState.Model.AnonymousTutor = False
        TutorState.Model.TutorPreference = New clsTutorPreferencies With {.Name = "Bo", .ClassDirectory = m_sDir, .AutoScanInterval = 30}
        Assert.True(TutorState.Run("WriteTutorConfigFile", sFile))
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("AutoscanInterval=""30""", "AutoscanInterval="""""), Text.Encoding.Unicode)

        TutorState.Model.TutorPreference = New clsTutorPreferencies
        TutorState.Run("ReadTutorConfigFile", sFile)
        Assert.Equal({"Bo", "10"}, {TutorState.Model.TutorPreference.Name, TutorState.Model.TutorPreference.AutoScanInterval.ToString})
    End Sub

    <Fact>
    Public Sub ClassSavedThenOpenedIsTheSameClass()
        Dim sFile As String = Path.Combine(m_sDir, "3B.ccf")
        OpenClass(Nothing)
        TutorState.Model.ClassName = "3B"
        TutorState.Model.ActiveSessionID = "2"
        TutorState.Model.Sessions("1").Controller.StudentAdd(New clsUser With {.ID = 7, .Name = "Cy Dunn", .WSDomain = "CLASSROOM", .WSNumber = "7", .Location = New Point(60, 120), .LoginName = "cdunn"})
        Assert.True(TutorState.Run("WriteClassFile", sFile))

        OpenClass(sFile)
        Assert.Equal({"3B", "2"}, {TutorState.Model.ClassName, TutorState.Model.ActiveSessionID})
        Dim oStud As clsUser = TutorState.Model.UsersList("7")
        Assert.Equal({"Cy Dunn", "1", "CLASSROOM", "7", "cdunn"}, {oStud.Name, oStud.SessionID, oStud.WSDomain, oStud.WSNumber, oStud.LoginName})
        Assert.Equal(New Point(60, 120), oStud.Location)
    End Sub

    ''' <summary>A save that failed on a student whose computer is not known yet leaves the file free for the next save.</summary>
    <Fact>
    Public Sub ClassSavedAgainAfterAFailedSaveOpensWithItsStudents()
        Dim sFile As String = Path.Combine(m_sDir, "3C.ccf")
        Dim mWrite As MethodInfo = GetType(clsAppModel).Assembly.GetType("Tutor400.clsClassFileHandler").GetMethod("Write")
        OpenClass(Nothing)
        TutorState.Model.ClassName = "3C"
        Dim oStud As New clsUser With {.ID = 8, .Name = "Di Eng", .WSDomain = "CLASSROOM", .WSNumber = "8", .ComputerName = Nothing}
        TutorState.Model.Sessions("1").Controller.StudentAdd(oStud)
        Assert.Throws(Of TargetInvocationException)(Sub() mWrite.Invoke(Nothing, {sFile, TutorState.Model}))

        oStud.ComputerName = "PC08"
        mWrite.Invoke(Nothing, {sFile, TutorState.Model})
        OpenClass(sFile)
        Assert.Equal("Di Eng", TutorState.Model.UsersList("8").Name)
    End Sub

    <Fact>
    Public Sub ClassFileThatCCFMakerWritesOpensWithItsStudents()
        File.WriteAllLines(Path.Combine(m_sDir, "students.csv"), {"School;Class;Student;Login", "S01;3A;Ann Lee;alee", "S01;3A;Bo Park;bpark"})
        Dim oInfo As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CCFMaker.exe") & " students.csv") With {.UseShellExecute = False, .WorkingDirectory = m_sDir}
        Using oMaker As Process = Process.Start(oInfo)
            Assert.True(oMaker.WaitForExit(20000))
            Assert.Equal(0, oMaker.ExitCode)
        End Using

        OpenClass(Path.Combine(m_sDir, "S01", "3A.ccf"))
        Assert.Equal("3A", TutorState.Model.ClassName)
        Dim oUsers As SortedList(Of String, clsUser) = TutorState.Model.UsersList
        Assert.Equal({"Ann Lee", "Bo Park"}, {oUsers("1").Name, oUsers("2").Name})
        Assert.Equal({"0", "0"}, {oUsers("1").SessionID, oUsers("2").SessionID})
        Assert.Equal({"alee", "bpark"}, {oUsers("1").LoginName, oUsers("2").LoginName})
        Assert.Equal(New Point(60, 0), oUsers("2").Location)
    End Sub

    <Fact>
    Public Sub UnreadableClassFileIsReportedAsCorrupted()
        Dim sFile As String = Path.Combine(m_sDir, "bad.ccf")
        File.WriteAllText(sFile, "<Classroom ClassName=""x""><Session ID=""zero""/></Classroom>")
        Dim aArgs() As Object = {sFile, "", Nothing}
        Assert.False(TutorState.Run("ReadClassFile", aArgs))
        Assert.Equal(BrandPridelio.TutorCommon.ClassFileFailure.Corrupted, CType(aArgs(2), BrandPridelio.TutorCommon.ClassFileFailure))
    End Sub

    ''' <summary>A machine without the study registry key is no demo installation.</summary>
    <Fact>
    Public Sub NoRegistryKeyMeansNoDemoInstallation()
        Assert.False(TutorState.Model.IsDemoInstallation)
    End Sub

    ''' <summary>Opens a class as the Open class dialog's handler does: the students of the class
    ''' before are removed, the file is read and its students take their places.</summary>
    Private Shared Sub OpenClass(ByVal sFile As String)
        Reach.Call(TutorState.Model.Controller, "RemoveLayoutStudents")
        If sFile Is Nothing Then Return
        Dim aArgs() As Object = {sFile, "", Nothing}
        Assert.True(TutorState.Run("ReadClassFile", aArgs), CStr(aArgs(1)))
        clsAppController.PopulateStudents()
    End Sub

End Class

''' <summary>
''' The program's state as Main and InitializeAppView build it up to the tutor login: the globals,
''' settings and language, the six sessions with their views and controllers, the state manager and
''' the activities. The program's module and several steps are Friend, so they are reached by name.
''' </summary>
Public Class TutorState
    Implements IDisposable

    Private Shared ReadOnly m_tMain As Type = GetType(clsAppModel).Assembly.GetType("Tutor400.modMain")

    Public Sub New()
        m_tMain.GetField("BRAND").SetValue(Nothing, Run("GetBrand"))
        m_tMain.GetField("APPLOG").SetValue(Nothing, New clsAppLogWrapper("Tutor"))
        For Each sGlobal As String In {"LOCAL clsLocalization", "AUDIOSOURCES clsAudioSources", "ACTIVITIES clsActivities", "APPMODEL clsAppModel", "APPVIEW frmAppView",
                                       "MySTM clsSTMController", "MYWORKSTATION clsUser", "RegLOCALMACHINE clsRegLocalMachine", "RegCURRENTUSER clsRegCurrentUser", "APPSETTINGS clsAppSettings"}
            Dim aParts() As String = sGlobal.Split(" "c)
            m_tMain.GetField(aParts(0)).SetValue(Nothing, Activator.CreateInstance(m_tMain.Assembly.GetType("Tutor400." & aParts(1)), True))
        Next
        Model.OSVersion = CType(If(Environment.OSVersion.Version.Major >= 6, 6, 5), BrandPridelio.TutorCommon.WinOSVersion)
        Reach.Global("APPSETTINGS").Initialize()
        Reach.Global("LOCAL").Initialize()
        Reach.Global("AUDIOSOURCES").Initialize()
        Reach.Global("ACTIVITIES").Initialize()
        Run("CreateSessions")
        Model.Controller = New clsAppController With {.Model = Model, .View = Model.View}
        Model.ClassroomControls = New clsClassroomControlsModel
        Reach.Call(Model.ClassroomControls, "Initialize")
        Reach.Call(Reach.Global("MySTM"), "Initialize", Model.View)
        Reach.Call(Model.Controller, "PopulateSessions")
        Dim oTabs As New clsSesTabsView With {.Model = Model}
        Reach.Set(Model.View, "SesTabView", oTabs)
        oTabs.Initialize(New Point(230, 12))
        Reach.Call(Model.Controller, "PopulateActivities", Reach.Get(Reach.Global("ACTIVITIES"), "Items"), False)
    End Sub

    Public Shared ReadOnly Property Model As clsAppModel
        Get
            Return CType(Reach.Global("APPMODEL"), clsAppModel)
        End Get
    End Property

    ''' <summary>Calls a procedure of the program's module; ByRef arguments come back in aArgs.</summary>
    Public Shared Function Run(ByVal sName As String, ByVal ParamArray aArgs() As Object) As Object
        Return m_tMain.GetMethod(sName, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, aArgs)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Reach.Global("MySTM").Dispose()
        Model.Dispose()
        CType(Reach.Global("APPVIEW"), Form).Dispose()
    End Sub

End Class
