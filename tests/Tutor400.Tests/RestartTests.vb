' File > Restart and Restart and select Tutor: the program leaves and the wait-screen program beside
' it (BRAND.WAITSCREEN_EXENAME, stubs/WScreen) starts it again. The restart starts the program that
' runs it, so this test project's own program (Main below) plays Tutor400 in a process of its own.
' It begins behind the licence check, in the state that TutorState builds up to the tutor login.
Imports System.IO
Imports Tutor400

<Collection("Tutor400")>
Public Class RestartTests

    Private Const RECORD As String = "TUTOR400_RESTARTED"
    Private Const MENU As String = "TUTOR400_RESTART_MENU"

    <Theory>
    <InlineData("mnuRestartAndSelect", "SELECT_TUTOR Study")>
    <InlineData("mnuSubRestart", "Study")>
    Public Sub RestartStartsTheProgramAgainWithTheSelectTutorArgumentWhenAsked(ByVal sMenu As String, ByVal sArguments As String)
        Dim sHome As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "restart-" & Guid.NewGuid().ToString("N"))).FullName
        Dim sRecord As String = Path.Combine(sHome, "restarted")
        Dim sProgram As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Tutor400.Tests.exe")
        Dim oInfo As New ProcessStartInfo("mono", sProgram) With {.UseShellExecute = False}
        oInfo.EnvironmentVariables("HOME") = sHome
        oInfo.EnvironmentVariables(RECORD) = sRecord
        oInfo.EnvironmentVariables(MENU) = sMenu
        Try
            Using oTutor As Process = Process.Start(oInfo)
                If Not oTutor.WaitForExit(60000) Then oTutor.Kill()
                Assert.True(oTutor.HasExited)
            End Using
            Dim dEnd As Date = Now.AddSeconds(30)
            Do Until File.Exists(sRecord) OrElse Now > dEnd
                Threading.Thread.Sleep(200)
            Loop
            Dim aRestarted() As String = File.ReadAllLines(sRecord)
            ' The wait screen that started it shows "Restarting..." a while longer.
            Using oWaitScreen As Process = Process.GetProcessById(CInt(aRestarted(1)))
                Dim sWaitScreen As String = File.ReadAllText("/proc/" & oWaitScreen.Id & "/cmdline")
                If sWaitScreen.Contains("WScreen.exe") Then oWaitScreen.Kill()
                Assert.Contains("/Mode=4/RestartAppFullName=" & sProgram & "/", sWaitScreen)
            End Using
            Assert.Equal(sProgram & " " & sArguments, aRestarted(0))
        Finally
            Directory.Delete(sHome, True)
        End Try
    End Sub

    ''' <summary>
    ''' The test project's program. Started by the test, it is Tutor400 with the tutor Ann logged in
    ''' and the class unchanged, and restarts from the File menu item the test names. Started again
    ''' with arguments, it writes its command line and the process that started it to the file the
    ''' test names.
    ''' </summary>
    Public Shared Sub Main(ByVal aArgs() As String)
        Dim sRecord As String = Environment.GetEnvironmentVariable(RECORD)
        If aArgs.Length > 0 Then
            Dim sStat As String = File.ReadAllText("/proc/self/stat")
            File.WriteAllLines(sRecord & ".part", {Environment.CommandLine, sStat.Substring(sStat.LastIndexOf(")"c) + 2).Split(" "c)(1)})
            File.Move(sRecord & ".part", sRecord)
            Return
        End If
        Dim oState As New TutorState
        TutorState.Model.TutorPreference.Name = "Ann"
        TutorState.Model.SaveClassfile = False
        Dim oMenu As MenuItem = CType(Reach.Get(TutorState.Model.View, Environment.GetEnvironmentVariable(MENU)), MenuItem)
        oMenu.PerformClick()
    End Sub

End Class
