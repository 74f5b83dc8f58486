' The kiosk launcher run as its own program: it shows the message, kills the named process, launches
' the program after the interval and exits; the option flags and the show rule choose the steps, and a
' bad interval falls back to 3000 ms.
Imports System.Diagnostics
Imports System.IO

Public Class KioskLauncherTests
    Implements IDisposable

    Private ReadOnly m_sDir As String = Path.Combine(Path.GetTempPath(), "kiosk-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly m_oVictim As Process

    ''' <summary>Starts a copy of sleep under a name of its own, so that it is the only process of that name.</summary>
    Public Sub New()
        Directory.CreateDirectory(m_sDir)
        File.Copy("/bin/sleep", Path.Combine(m_sDir, VictimName))
        Process.Start("chmod", "+x " & Path.Combine(m_sDir, VictimName)).WaitForExit()
        m_oVictim = Process.Start(Path.Combine(m_sDir, VictimName), "60")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_oVictim.HasExited Then m_oVictim.Kill()
        m_oVictim.WaitForExit()
        Directory.Delete(m_sDir, True)
    End Sub

    Private ReadOnly Property VictimName() As String
        Get
            Return "kv" & Path.GetFileName(m_sDir).Substring(6)
        End Get
    End Property

    ''' <summary>Runs the launcher (from the build folder, not xunit's shadow copy) in the test folder and returns what it traced.</summary>
    Private Function RunLauncher(ByVal sSwitches As String) As String
        Dim oInfo As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KioskLauncher.exe") & " " & sSwitches) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = m_sDir}
        oInfo.EnvironmentVariables("MONO_TRACE_LISTENER") = "Console.Out"
        Using oLauncher As Process = Process.Start(oInfo)
            Dim sOut As String = oLauncher.StandardOutput.ReadToEnd()
            Assert.True(oLauncher.WaitForExit(20000))
            Return sOut
        End Using
    End Function

    <Fact>
    Public Sub ShowsKillsLaunchesAndExits()
        Dim sOut As String = RunLauncher("/MF7 /DTHello /IK300 /KP" & VictimName & " /STStarting /IL300 /LUtouch /APlaunched /IS300")
        Assert.Contains("Message: Hello", sOut)
        Assert.Contains("Message: Starting", sOut)
        Assert.True(m_oVictim.WaitForExit(5000))
        Assert.True(File.Exists(Path.Combine(m_sDir, "launched")))
        Assert.Contains("Exit from application", sOut)
    End Sub

    ''' <summary>Without bit 4 nothing is launched, and the Disabled rule shows no message.</summary>
    <Fact>
    Public Sub KillOnlyWithHiddenMessage()
        Dim sOut As String = RunLauncher("/MF2 /DTHello /SRDisabled /KP" & VictimName & " /LUtouch /APlaunched")
        Assert.DoesNotContain("Message:", sOut)
        Assert.True(m_oVictim.WaitForExit(5000))
        Assert.False(File.Exists(Path.Combine(m_sDir, "launched")))
    End Sub

    ''' <summary>A missing or bad switch skips its step or ends the launcher with its log line, not with an exception.</summary>
    <Fact>
    Public Sub MissingOrBadSwitchesExitCleanly()
        For Each sSwitches As String In {"/DTHello", "/MFx /DTHello", "/mf7 /DTHello"}
            Dim sOut As String = RunLauncher(sSwitches)
            Assert.Contains("Main - Length parameters 0", sOut)
            Assert.DoesNotContain("Message:", sOut)
        Next
        Assert.Contains("Exit from application", RunLauncher("/MF2 /DTHello"))
        Assert.Contains("Exit from application", RunLauncher("/MF4 /IL100 /LUtouch /APlaunched /IS100"))
        Assert.True(File.Exists(Path.Combine(m_sDir, "launched")))
        For Each sSwitches As String In {"/MF4 /IL100 /STgo /IS100", "/MF4 /IL100 /STgo /LU /IS100"}
            Dim sOut As String = RunLauncher(sSwitches)
            Assert.Contains("Exit from application", sOut)
            Assert.DoesNotContain("Launching:", sOut)
        Next
    End Sub

    <Fact>
    Public Sub BadIntervalsFallBackTo3000()
        For Each sText As String In {Nothing, "", "abc", "99", "360001", "99999999999"}
            Assert.Equal(3000, Global.KioskLauncher.ParseInterval(sText))
        Next
        Assert.Equal(100, Global.KioskLauncher.ParseInterval(" 100 "))
        Assert.Equal(360000, Global.KioskLauncher.ParseInterval("360000"))
    End Sub

End Class
