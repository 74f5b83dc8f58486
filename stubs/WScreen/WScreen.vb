' Stand-in for the maker's wait-screen program WScreen.exe (BRAND.WAITSCREEN_EXENAME), which Tutor400
' starts from its own folder: as its splash while it loads, as its watchdog while it exits and as
' its restarter. It takes one argument line of "/Key=Value/" pairs; a value may hold slashes, as a
' path does, since a pair begins only at a slash followed by a key and "=".
'   Mode=1  shows ShowText until it is ended or ShowTime ms have passed.
'   Mode=2  the same, and kills the processes named ProcessToKill as it ends.
'   Mode=3  shows ShowText while a process named ProcessToKill runs; once ShowTime ms have passed,
'           three clicks on it within 2000 ms kill that process.
'   Mode=4  shows RestartText, starts RestartAppFullName with RestartArguments after
'           RestartDelayBefore ms and ends RestartDelayAfter ms later.
' Mono starts a managed .exe through Process.Start by itself, with the mono that runs this one.
Imports System.Text.RegularExpressions

Friend Module WScreen

    Friend Sub Main(ByVal aArgs() As String)
        Application.EnableVisualStyles()
        Application.Run(New frmWaitScreen(ParseArguments(String.Join(" ", aArgs))))
    End Sub

    ''' <summary>The "/Key=Value/Key=Value/" line as keys (of any case) and values.</summary>
    Friend Function ParseArguments(ByVal sLine As String) As Dictionary(Of String, String)
        Dim dArgs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If sLine.EndsWith("/") Then sLine = sLine.Substring(0, sLine.Length - 1)
        For Each sPair As String In Regex.Split(sLine, "/(?=\w+=)")
            Dim iEqual As Integer = sPair.IndexOf("="c)
            If iEqual > 0 Then dArgs(sPair.Substring(0, iEqual)) = sPair.Substring(iEqual + 1)
        Next
        Return dArgs
    End Function

End Module

Friend Class frmWaitScreen
    Inherits Form

    Private Const CLICKS_TO_KILL As Integer = 3
    Private Const CLICK_PERIOD As Integer = 2000

    Private ReadOnly m_dArgs As Dictionary(Of String, String)
    Private ReadOnly m_iMode As Integer
    Private WithEvents lblText As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle}
    Private WithEvents tmrStep As New Timer
    Private WithEvents tmrWatch As New Timer With {.Interval = 500}
    Private m_dtShown As Date
    Private ReadOnly m_lstClicks As New List(Of Date)
    Private m_bRestarted As Boolean

    Friend Sub New(ByVal dArgs As Dictionary(Of String, String))
        m_dArgs = dArgs
        m_iMode = Number("Mode")
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 90)
        BackColor = Color.White
        ShowInTaskbar = False
        TopMost = True
        lblText.Text = If(m_iMode = 4, Arg("RestartText"), Arg("ShowText"))
        Controls.Add(lblText)
    End Sub

    Private Function Arg(ByVal sKey As String) As String
        Dim sValue As String = Nothing
        m_dArgs.TryGetValue(sKey, sValue)
        Return If(sValue, "")
    End Function

    Private Function Number(ByVal sKey As String) As Integer
        Dim iValue As Integer
        Integer.TryParse(Arg(sKey), iValue)
        Return iValue
    End Function

    Private Sub frmWaitScreen_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        m_dtShown = Now
        Select Case m_iMode
            Case 1, 2
                If Number("ShowTime") > 0 Then StartStep(Number("ShowTime"))
            Case 3
                tmrWatch.Start()
            Case 4
                StartStep(Number("RestartDelayBefore"))
            Case Else
                Close()
        End Select
    End Sub

    Private Sub StartStep(ByVal iMilliseconds As Integer)
        tmrStep.Interval = Math.Max(1, iMilliseconds)
        tmrStep.Start()
    End Sub

    Private Sub tmrStep_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStep.Tick
        tmrStep.Stop()
        If m_iMode = 4 AndAlso Not m_bRestarted Then
            m_bRestarted = True
            Process.Start(Arg("RestartAppFullName"), Arg("RestartArguments"))
            StartStep(Number("RestartDelayAfter"))
        Else
            Close()
        End If
    End Sub

    ''' <summary>The watchdog ends with the process it watches.</summary>
    Private Sub tmrWatch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrWatch.Tick
        If ProcessesToKill().Length = 0 Then Close()
    End Sub

    Private Sub lblText_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblText.MouseDown, Me.MouseDown
        If m_iMode <> 3 OrElse Now < m_dtShown.AddMilliseconds(Number("ShowTime")) Then Return
        m_lstClicks.Add(Now)
        m_lstClicks.RemoveAll(Function(dtClick) dtClick < Now.AddMilliseconds(-CLICK_PERIOD))
        If m_lstClicks.Count >= CLICKS_TO_KILL Then
            KillProcesses()
            Close()
        End If
    End Sub

    Private Sub frmWaitScreen_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If m_iMode = 2 Then KillProcesses()
    End Sub

    Private Function ProcessesToKill() As Process()
        Dim sName As String = Arg("ProcessToKill")
        Return Array.FindAll(Process.GetProcesses(), Function(oProcess) sName.Length > 0 AndAlso String.Equals(ProgramName(oProcess), sName, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' A process's name. Mono names every other program that it runs "mono-sgen" (only its own
    ''' process takes the program's name), so there the name is that of the .exe on the command line.
    ''' </summary>
    Private Shared Function ProgramName(ByVal oProcess As Process) As String
        Try
            Dim sCmdLine As String = "/proc/" & oProcess.Id & "/cmdline"
            If oProcess.ProcessName.StartsWith("mono") AndAlso IO.File.Exists(sCmdLine) Then
                For Each sArg As String In IO.File.ReadAllText(sCmdLine).Split(ChrW(0))
                    If sArg.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then Return IO.Path.GetFileNameWithoutExtension(sArg)
                Next
            End If
            Return oProcess.ProcessName
        Catch ex As Exception
            ' The process has ended meanwhile.
            Return ""
        End Try
    End Function

    Private Sub KillProcesses()
        For Each oProcess As Process In ProcessesToKill()
            If oProcess.Id <> Process.GetCurrentProcess().Id AndAlso Not oProcess.HasExited Then oProcess.Kill()
        Next
    End Sub

End Class
