Imports System.ComponentModel
Imports System.Globalization

Partial Public NotInheritable Class LauncherForm
    Inherits Form

    ''' <summary>
    ''' Presentation flags of the message form.
    ''' </summary>
    Private Const MSG_FORM As String = "/MF"
    ''' <summary>
    ''' Text to display.
    ''' </summary>
    Private Const DISPLAY_TEXT As String = "/DT"
    ''' <summary>
    ''' Rule of show.
    ''' </summary>
    Private Const SHOW_RULE As String = "/SR"
    ''' <summary>
    ''' Process to be killed.
    ''' </summary>
    Private Const KILL_PROCESS As String = "/KP"
    ''' <summary>
    ''' Interval before killing the process.
    ''' </summary>
    Private Const INTERVAL_KILLPROCESS As String = "/IK"
    ''' <summary>
    ''' Path to process.
    ''' </summary>
    Private Const LAUNCH_PROCESS As String = "/LU"
    ''' <summary>
    ''' Attributes to start the process.
    ''' </summary>
    Private Const ATTRIBUTES_PROCESS As String = "/AP"
    ''' <summary>
    ''' Text shown before launching the process.
    ''' </summary>
    Private Const SECOND_TEXT As String = "/ST"
    ''' <summary>
    ''' Time interval before launching the process.
    ''' </summary>
    Private Const INTERVAL_LAUNCH As String = "/IL"
    ''' <summary>
    ''' Time interval after launching the process.
    ''' </summary>
    Private Const INTERVAL_SECONDLAUNCH As String = "/IS"

    ''' <summary>
    ''' Rule value: always.
    ''' </summary>
    Private Const SHOW_PRESENTATION_FORM_ALWAYS As String = "A"
    ''' <summary>
    ''' Rule value: never.
    ''' </summary>
    Private Const SHOW_PRESENTATION_FORM_NEVER As String = "N"

    ''' <summary>
    ''' Flag: wait the presentation interval.
    ''' </summary>
    Private Const PRESENTATION_FORM_TIME As Integer = 1
    ''' <summary>
    ''' Flag: kill the process.
    ''' </summary>
    Private Const PROCESS_KILL_TIME As Integer = 2
    ''' <summary>
    ''' Flag: launch the process.
    ''' </summary>
    Private Const PROCESS_LAUNCH_TIME As Integer = 4

    ''' <summary>
    ''' Default shown interval.
    ''' </summary>
    Private Const DEFAULT_TIME_INTERVAL As Integer = 3000

    ''' <summary>
    ''' Event when the form is loaded.
    ''' </summary>
    ''' <param name="sender">Sender object.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub MainLoad(ByVal sender As Object, ByVal e As EventArgs)

        Dim argsApp() As String
        Dim I As Integer
        Dim arg As String

        Dim TimeText As String
        Dim TextToShow As String
        Dim RuleText As String

        ' The whole command line, including the program path, is split wherever a slash occurs, so
        ' element 0 holds the path and any text before the first switch.
        argsApp = Environment.CommandLine.ToString.Replace("/", "|/").Split("|"c)

        TextToShow = String.Empty
        TimeText = String.Empty
        RuleText = String.Empty

        If argsApp.Length.Equals(0) Then
            Trace.WriteLine("Main - Parameters length 0")
            Application.Exit()
        Else
            ' Every element is tested against every switch, so switches may come in any order, and
            ' a repeated switch keeps its last value.
            For I = 0 To (argsApp.Length - 1)
                arg = argsApp(I).Trim
                Trace.WriteLine(arg)

                'Presentation message form.
                If arg.StartsWith(MSG_FORM, StringComparison.OrdinalIgnoreCase) Then
                    MessageFormParam = arg.Replace(MSG_FORM, String.Empty).Trim
                End If

                'Text display.
                If arg.StartsWith(DISPLAY_TEXT.ToString, StringComparison.OrdinalIgnoreCase) Then
                    ' The display text is not trimmed, so any spaces around it are shown.
                    TextToShow = arg.Replace(DISPLAY_TEXT, String.Empty)
                End If

                'Process to kill.
                If arg.StartsWith(KILL_PROCESS, StringComparison.OrdinalIgnoreCase) Then
                    ProcessToKill = arg.Replace(KILL_PROCESS, String.Empty).Trim
                End If

                'Time to perform process kill.
                If arg.StartsWith(INTERVAL_KILLPROCESS, StringComparison.OrdinalIgnoreCase) Then
                    TimeText = arg.Replace(INTERVAL_KILLPROCESS, String.Empty).Trim
                End If

                'Text shown before launching process.
                If arg.StartsWith(SECOND_TEXT, StringComparison.OrdinalIgnoreCase) Then
                    TextFromFile = arg.Replace(SECOND_TEXT, String.Empty)
                End If

                'Second time to launch process.
                If arg.StartsWith(INTERVAL_SECONDLAUNCH, StringComparison.OrdinalIgnoreCase) Then
                    IntervalSecondLaunch = arg.Replace(INTERVAL_SECONDLAUNCH, String.Empty).Trim
                End If

                'Time to launch process.
                If arg.StartsWith(INTERVAL_LAUNCH, StringComparison.OrdinalIgnoreCase) Then
                    IntervalLaunchProcess = arg.Replace(INTERVAL_LAUNCH, String.Empty).Trim
                End If

                'Attributes to start process.
                If arg.StartsWith(ATTRIBUTES_PROCESS, StringComparison.OrdinalIgnoreCase) Then
                    AttributesProcessToLaunch = arg.Replace(ATTRIBUTES_PROCESS, String.Empty).Trim
                End If

                'Path process to launch.
                If arg.StartsWith(LAUNCH_PROCESS, StringComparison.OrdinalIgnoreCase) Then
                    PathProcessToLaunch = arg.Replace(LAUNCH_PROCESS, String.Empty).Trim
                End If

                'Rule for showing.
                If arg.StartsWith(SHOW_RULE, StringComparison.OrdinalIgnoreCase) Then
                    RuleText = arg.Replace(SHOW_RULE, String.Empty).Trim
                End If
            Next I
        End If

        ' The flags value is required; without it the application closes without showing anything.
        If String.IsNullOrEmpty(MessageFormParam) Then
            Trace.WriteLine("Main - Length parameters 0")
            Application.Exit()
            Exit Sub
        End If

        ' The flags value must be an invariant-culture integer, otherwise the application closes
        ' here.
        If Not Integer.TryParse(MessageFormParam, NumberStyles.Integer, CultureInfo.InvariantCulture, Nothing) OrElse _
            Integer.Parse(MessageFormParam, NumberStyles.Integer, CultureInfo.InvariantCulture) < 0 OrElse _
            Integer.Parse(MessageFormParam, NumberStyles.Integer, CultureInfo.InvariantCulture) > Integer.MaxValue Then
            Trace.WriteLine("Main - Length parameters 0")
            Application.Exit()
            Exit Sub
        End If

        ' An empty or unrecognised rule leaves the user text shown.
        If RuleText.Length.Equals(0) Then
            userTextIsShowed = True
        Else
            If Not RuleText.StartsWith(SHOW_PRESENTATION_FORM_ALWAYS, StringComparison.OrdinalIgnoreCase) _
            And RuleText.StartsWith(SHOW_PRESENTATION_FORM_NEVER, StringComparison.OrdinalIgnoreCase) Then
                userTextIsShowed = False
            Else
                userTextIsShowed = True
            End If
        End If

        ' Bit 1 of the flags picks the first wait. For example, flags 5 (1 + 4) waits the /IK
        ' interval and then launches; flags 4 waits one second and then launches.
        If (Integer.Parse(MessageFormParam, NumberStyles.Integer, CultureInfo.InvariantCulture) And PRESENTATION_FORM_TIME) Then
            ' The /IK value sets this first wait whether or not a kill is requested.
            Timer.Interval = ParseInterval(TimeText)
        Else
            Timer.Interval = 1000
        End If

        Me.StartPosition = FormStartPosition.CenterScreen
        Me.BackColor = Color.FromArgb(85, 141, 194)

        ' Stablish text
        ShowText(TextToShow)

        ' The timer starts only after all fields above are set, because the tick reads them.
        Timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Event to timer tick.
    ''' </summary>
    ''' <param name="sender">Sender object.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub TimerTick(ByVal sender As Object, ByVal e As EventArgs)
        Dim args As Integer

        ' The timer is stopped so this handler runs once; any later stage runs on TimerKP.
        Timer.Enabled = False
        args = Integer.Parse(MessageFormParam, NumberStyles.Integer, CultureInfo.InvariantCulture)
        ' The presentation bit is cleared so the remaining bits pick the actions. Flags 1 gives 0
        ' and exits after the wait; flags 3 gives 2, which kills and then exits.
        args = args And Not PRESENTATION_FORM_TIME

        If args = 0 Then
            ExitApplication()
        End If

        If (args And PROCESS_KILL_TIME) Then
            ' An empty process name skips the kill, but the kill bit is still cleared.
            If Not String.IsNullOrEmpty(ProcessToKill) Then
                KillProcess()
            End If
            args = args And Not PROCESS_KILL_TIME
            If args = 0 Then
                ExitApplication()
            End If
        End If
        ' The launch does not happen here. TimerKP runs it after the /IL interval, and the second
        ' text is shown meanwhile.
        If (args And PROCESS_LAUNCH_TIME) Then
            TimerKP.Interval = ParseInterval(IntervalLaunchProcess)
            Trace.WriteLine("Second interval: " & TimerKP.Interval & "msec")
            ShowText(TextFromFile)
            TimerKP.Enabled = True
        End If
        ' If no launch was scheduled, there is nothing left to wait for.
        If Not TimerKP.Enabled Then
            ExitApplication()
        End If
    End Sub

    ''' <summary>
    ''' Kill the process.
    ''' </summary>
    Private Sub KillProcess()
        Try
            Dim list() As Process = Process.GetProcessesByName(ProcessToKill)
            ' Only a single match is killed; zero or several matches are just traced.
            ' GetProcessesByName takes the name without its extension.
            If list.Length = 1 Then
                list(0).Kill()
                Trace.WriteLine("Process killed: " & ProcessToKill)
            Else
                Trace.WriteLine("Process to kill: " & ProcessToKill & " not found or found several instances. Length array: " & list.Length)
            End If
        Catch ex As InvalidOperationException
            Trace.WriteLine("Kill process." & ProcessToKill)
            Trace.WriteLine("Exception: " & ex.Message)
        Catch ex As NotSupportedException
            Trace.WriteLine("Kill process." & ProcessToKill)
            Trace.WriteLine("Exception: " & ex.Message)
        Catch ex As Win32Exception
            Trace.WriteLine("Kill process." & ProcessToKill)
            Trace.WriteLine("Exception: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exit from application.
    ''' </summary>
    Public Shared Sub ExitApplication()
        Trace.WriteLine("Exit from application")
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Convert string number to interval number. This number will be between 100 millisecond and
    ''' 360000 millisecond. This is 6 minutes.
    ''' </summary>
    ''' <param name="timeText">String to convert</param>
    ''' <returns>Integer number</returns>
    Public Shared Function ParseInterval(ByVal timeText As String) As Integer
        ' Default interval time
        Dim timeInterval As Integer = DEFAULT_TIME_INTERVAL
        Dim time As Integer

        ' Null, empty, non-numeric or overflowing text, or a value outside 100 to 360000
        ' inclusive, all give 3000. For example, "50" gives 3000, "2000" gives 2000 and "400000"
        ' gives 3000.
        If timeText Is Nothing Then
            Return timeInterval
        Else
            If timeText.Length = 0 Then
                Return timeInterval
            Else
                Try
                    time = Integer.Parse(timeText.Trim, NumberStyles.Integer, CultureInfo.InvariantCulture)
                    If time < 100 Or time > 360000 Then
                        Return timeInterval
                    End If
                    Return time
                Catch ex As ArgumentNullException
                    Trace.WriteLine("Main - Argument null: " & timeText.ToString)
                    Trace.WriteLine("Exception: " & ex.Message)
                Catch ex As FormatException
                    Trace.WriteLine("Main - Argument null: " & timeText.ToString)
                    Trace.WriteLine("Exception: " & ex.Message)
                Catch ex As OverflowException
                    Trace.WriteLine("Main - Argument null: " & timeText.ToString)
                    Trace.WriteLine("Exception: " & ex.Message)
                End Try
            End If
        End If

        Return timeInterval
    End Function

    ''' <summary>
    ''' Stablish the text.
    ''' </summary>
    ''' <param name="labelText">Text to show.</param>
    Private Sub ShowText(ByVal labelText As String)
        ' With no text, or when the rule hides text, the form stays open but becomes fully
        ' transparent.
        If String.IsNullOrEmpty(labelText) Or Not userTextIsShowed Then
            Opacity = 0.0
            Exit Sub
        End If

        MessageForm.Text = labelText
        Opacity = 100
        ' Refresh repaints at once so the new text appears before the next timer wait.
        Me.BringToFront()
        Me.Refresh()

        Trace.WriteLine("Stablished label: " & labelText)
    End Sub

    ''' <summary>
    ''' Launch the process, then exit on the next tick.
    ''' </summary>
    ''' <param name="sender">Sender object.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub LaunchProcess(ByVal sender As Object, ByVal e As EventArgs)
        TimerKP.Enabled = False
        ' routeProcessWasWritten counts the stages: 0 launches and waits the /IS interval, 1
        ' exits.
        Select Case routeProcessWasWritten
            Case 0
                ' With no path the application exits at once and skips the /IS wait.
                If String.IsNullOrEmpty(PathProcessToLaunch) Then
                    ExitApplication()
                    Exit Sub
                End If
                Try
                    Trace.WriteLine("Attributes to launch: " & PathProcessToLaunch & " - Attributes: " & AttributesProcessToLaunch)
                    ' Start failures are only traced, so the stage still advances and the
                    ' application exits after the /IS interval.
                    Process.Start(PathProcessToLaunch, AttributesProcessToLaunch)
                Catch ex As Win32Exception
                    Trace.WriteLine("PorcessToRun: " & PathProcessToLaunch)
                    Trace.WriteLine("Exception: " & ex.Message)
                Catch ex As ObjectDisposedException
                    Trace.WriteLine("PorcessToRun: " & PathProcessToLaunch)
                    Trace.WriteLine("Exception: " & ex.Message)
                Catch ex As System.IO.FileNotFoundException
                    Trace.WriteLine("PorcessToRun: " & PathProcessToLaunch)
                    Trace.WriteLine("Exception: " & ex.Message)
                End Try
                ' The counter is advanced before TimerKP is re-armed, so its next tick reaches
                ' Case 1.
                routeProcessWasWritten += 1
                TimerKP.Interval = ParseInterval(IntervalSecondLaunch)
                Trace.WriteLine("Third interval: " & TimerKP.Interval & "msec")
                TimerKP.Enabled = True
                Exit Sub
            Case 1
                ExitApplication()
                Exit Sub
        End Select
    End Sub
End Class
