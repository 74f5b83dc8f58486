''' <summary>The main application form.</summary>
Public NotInheritable Class KioskLauncher

#Region "State-level variables, constants and enumerations for this form"

    ''' <summary>Maintains the option flags passed on the command line.</summary>
    ''' <remarks>Each bit is used to turn on or off an option.</remarks>
    Private cmdOptionsMask As String

    ''' <summary>Maintains the value (in milliseconds) to wait before
    ''' the process is started.</summary>
    Private execIntervalMS As String

    ''' <summary>Maintains the value (in milliseconds) to wait after
    ''' the process was started before the application exits.</summary>
    Private initialPauseMS As String

    ''' <summary>Maintains the name of the process to kill.</summary>
    Private processToKillName As String

    ''' <summary>The arguments passed to the started process.</summary>
    Private browserUrlArgs As String

    ''' <summary>Store the message to be displayed on screen.</summary>
    Private messageOnScreen As String

    ''' <summary>Indicates whether the message is shown on screen.</summary>
    Private messageAllowed As Boolean

    ''' <summary>Maintains the name of the process to start.</summary>
    Private applicationToStart As String

    ''' <summary>Stores the currently running option.</summary>
    Private phaseToProcess As Integer

    ''' <summary>The shortest accepted interval in milliseconds.</summary>
    Private Const lastKnownShortTimeInterval As Integer = 100

    ''' <summary>The longest accepted interval in milliseconds.</summary>
    Private Const lastKnownLongTimeInterval As Integer = 360000

#End Region


#Region "Private event handlers related to this form"


    ''' <summary>Handle the form's load event using the default method
    ''' name.</summary>
    ''' <param name="sender">The object that raised the form's load event.</param>
    ''' <param name="e">A System.EventArgs object that contains the event
    ''' data.</param>
    ''' <remarks>We handle the tasks related to initializing state and
    ''' controls and show the main form immediately.</remarks>
    Private Sub KioskLauncher_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Parse out the items from the command-line.
        'Slashes become bars and the items are split at spaces.
        Dim pCommandLineKeyValuePairIndex As Integer
        'Stores each key/value pair in array found on the command line.
        Dim pCommandLineKeyValuePair As String
        ' Environment.CommandLine starts with the executable path and keeps any quotes. Every
        ' slash becomes a bar before the split at each space, so keys are matched in their bar
        ' form. No value can hold a space, and a slash inside a value arrives as a bar.
        Dim pCommandLine() As String = Environment.CommandLine.Replace("/"c, "|"c).Split(" "c)


        Dim pCommandLineMessage As String = String.Empty
        Dim pCommandLineDisplayInterval As String = String.Empty
        Dim pCommandLineHIDE As String = String.Empty


        If pCommandLine.Length = 0 Then
            Trace.WriteLine(My.Resources.CommandLineEmpty)
            Application.Exit()

        End If

        'Only the values whose key is found are replaced.
        For pCommandLineKeyValuePairIndex = 0 To pCommandLine.Length - 1
            pCommandLineKeyValuePair = pCommandLine(pCommandLineKeyValuePairIndex).Trim
            Trace.WriteLine(pCommandLineKeyValuePair)

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineOptionsStr, StringComparison.OrdinalIgnoreCase) Then
                ' StartsWith ignores case, but Replace is case-sensitive and strips the key
                ' wherever it occurs. Later tokens with the same key overwrite earlier ones.
                cmdOptionsMask = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineOptionsStr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineProcessToStartNameStr, StringComparison.OrdinalIgnoreCase) Then
                ' Unlike the other values, the message is not trimmed.
                pCommandLineMessage = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineProcessToStartNameStr, String.Empty)
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineProcessToStartPauseStr, StringComparison.OrdinalIgnoreCase) Then

                ' The name of the process to kill comes from this key's value.
                processToKillName = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineProcessToStartPauseStr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineProcessToStartTmrStr, StringComparison.OrdinalIgnoreCase) Then

                pCommandLineDisplayInterval = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineProcessToStartTmrStr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineMessageStr, StringComparison.OrdinalIgnoreCase) Then

                messageOnScreen = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineMessageStr, String.Empty)
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineMessagePauseStr, StringComparison.OrdinalIgnoreCase) Then

                initialPauseMS = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineMessagePauseStr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineMessageTmrstr, StringComparison.OrdinalIgnoreCase) Then

                execIntervalMS = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineMessageTmrstr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineProcessToStartPriorityStr, StringComparison.OrdinalIgnoreCase) Then

                browserUrlArgs = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineProcessToStartPriorityStr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineExecutableStr, StringComparison.OrdinalIgnoreCase) Then

                applicationToStart = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineExecutableStr, String.Empty).Trim
            End If

            If pCommandLineKeyValuePair.StartsWith(My.Resources.CommandLineHideStr, StringComparison.OrdinalIgnoreCase) Then

                pCommandLineHIDE = pCommandLineKeyValuePair.Replace(My.Resources.CommandLineHideStr, String.Empty).Trim
            End If


        Next


        'Validate the key/value data
        If String.IsNullOrEmpty(cmdOptionsMask) Then
            Trace.WriteLine(My.Resources.LogCommandLineOptionsEmpty)
            Application.Exit()
            Exit Sub
        End If

        'Validate the options as an integer.
        If Not Integer.TryParse(cmdOptionsMask, Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, Nothing) OrElse Integer.Parse(cmdOptionsMask, Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture) < 0 OrElse Integer.Parse(cmdOptionsMask, Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture) > Integer.MaxValue Then
            Trace.WriteLine(My.Resources.LogCommandLineOptionsEmpty)
            Application.Exit()
            Exit Sub
        End If

        'Decide whether the message may be shown.
        If pCommandLineHIDE.Length = 0 Then
            ' Showing stays allowed unless the value starts with the Disabled or False resource
            ' text, so any other value keeps the message visible.
            messageAllowed = True

        ElseIf pCommandLineHIDE.StartsWith(My.Resources.Disabled, StringComparison.OrdinalIgnoreCase) Or pCommandLineHIDE.StartsWith(My.Resources.BooleanFalse, StringComparison.OrdinalIgnoreCase) Then
            messageAllowed = False

        Else
            messageAllowed = True

        End If


        ' Bit 1 only chooses whether the first tick waits the given display interval or a fixed
        ' 1000 ms.
        If (Integer.Parse(cmdOptionsMask, Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture) And 1) <> 0 Then

            'Set the display for as much as is specified here.
            tmrDisplay.Interval = ParseInterval(pCommandLineDisplayInterval)
        Else
            'Set the default interval.
            tmrDisplay.Interval = 1000
        End If

        'Initialize the form's style.
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        BackColor = Color.White

        ShowMessage(pCommandLineMessage)
        ' The timer starts only after its interval is set, so the first tick uses the chosen
        ' delay.
        tmrDisplay.Enabled = True

    End Sub


    ''' <summary>Responds to the main control timer.</summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">A System.EventArgs object that contains the event
    ''' data.</param>
    ''' <remarks>We use the control timer to decide the next
    ''' operation to perform before we can close the application.</remarks>
    Private Sub tmrDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDisplay.Tick

        'Disable this timer until we decide which operation to perform.
        tmrDisplay.Enabled = False

        'Load variables from the state.
        Dim cmdOptionsMaskValue As Integer
        ' Example: mask 7 waits the display interval, kills the named process, then starts the
        ' program. Mask 6 does the same after a 1000 ms first wait.
        cmdOptionsMaskValue = Integer.Parse(cmdOptionsMask, Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture)

        'The first bit only sets the display interval, so clear it.
        cmdOptionsMaskValue = (cmdOptionsMaskValue And Not 1)

        ' A mask of 0 or 1 has nothing left to run after bit 1 is cleared.
        If cmdOptionsMaskValue = 0 Then
            ExitApplication()
        End If

        'The second bit kills the named process.
        If (cmdOptionsMaskValue And 2) <> 0 Then
            ' We only apply this to the use case when the process
            ' name was specified.
            If Not String.IsNullOrEmpty(processToKillName) Then
                ReapServer()

            End If

            ' Bit 2 is cleared so that a mask of only 2 (or 3) exits right after the kill.
            cmdOptionsMaskValue = (cmdOptionsMaskValue And Not 2)

            If cmdOptionsMaskValue = 0 Then
                ExitApplication()

            End If

        End If

        'The third bit starts the process after the given interval.
        If (cmdOptionsMaskValue And 4) <> 0 Then
            tmrExec.Interval = ParseInterval(execIntervalMS)
            Trace.WriteLine(My.Resources.URLLogPrefix & tmrExec.Interval _
             & My.Resources.ExecutableLogSuffix)
            ' This second message replaces the first one, or turns the form transparent when it is
            ' empty or hidden.
            ShowMessage(messageOnScreen)
            tmrExec.Enabled = True
        End If

        'When there is nothing left to run, just terminate the application.
        If Not tmrExec.Enabled Then
            ExitApplication()

        End If

    End Sub


    ''' <summary>Process tmrExec's Tick event.</summary>
    ''' <param name="sender">The object</param>
    ''' <param name="e">A System.EventArgs</param>
    ''' <remarks>We use this timer to respond to any
    ''' process related responsibilities.</remarks>
    Private Sub tmrExec_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrExec.Tick

        'Disable the timer from ticking.
        tmrExec.Enabled = False

        'Process use according to the desired phase.
        Select Case (phaseToProcess)
            ' Phase 0 runs once: it starts the program, then waits the pause before phase 1 exits.
            Case 0
                'Phase zero: start the process.

                If String.IsNullOrEmpty(applicationToStart) Then
                    ExitApplication()
                    Exit Sub
                End If

                ' A failed start is only logged. The phase still advances, so the helper still
                ' waits and then exits.
                Try
                    Trace.WriteLine(My.Resources.phaseZeroStartExecutableLogPrefix & applicationToStart & My.Resources.phaseZeroDefaultTargetsQualifier & browserUrlArgs)

                    ' Process.Start with a file name uses the shell by default on .NET Framework,
                    ' so the target may be a document or a URL as well as an executable.
                    Process.Start(applicationToStart, browserUrlArgs)

                Catch ex As System.ComponentModel.Win32Exception
                    Trace.WriteLine(My.Resources.StartExecutableFailed & applicationToStart)
                    Trace.WriteLine(My.Resources.SystemError & ex.Message)
                Catch ex As System.ObjectDisposedException
                    Trace.WriteLine(My.Resources.StartExecutableFailed & applicationToStart)
                    Trace.WriteLine(My.Resources.SystemError & ex.Message)
                Catch ex As System.IO.FileNotFoundException
                    Trace.WriteLine(My.Resources.StartExecutableFailed & applicationToStart)
                    Trace.WriteLine(My.Resources.SystemError & ex.Message)
                End Try

                'Shift to phase one.
                phaseToProcess += 1
                ' Example: a pause of "2000" waits 2000 ms before exiting; missing or invalid text
                ' waits 3000 ms.
                tmrExec.Interval = ParseInterval(initialPauseMS)
                Trace.WriteLine(My.Resources.phaseZeroURLStartCobwebbedLogperfix _
                 & tmrExec.Interval & My.Resources.ExecutableLogSuffix)
                tmrExec.Enabled = True

            Case 1
                'Phase one
                ExitApplication()

        End Select

    End Sub

#End Region

#Region "Private routines related to this form"


    ''' <summary>Shows the message unless showing it is turned off.</summary>
    ''' <param name="pUserMessage">The message to display.</param>
    Private Sub ShowMessage(ByVal pUserMessage As String)

        'Hide the form when no message is defined or showing it is turned off.
        If String.IsNullOrEmpty(pUserMessage) Or Not messageAllowed Then
            ' The form stays open and its timers keep running; only its drawing is fully
            ' transparent.
            Opacity = 0
            Return
        End If

        'Set the message text.
        lblMessage.Text = pUserMessage

        'Show the form.
        Opacity = 100

        'Focus the window-form.
        BringToFront()
        ' Refresh repaints right away, so the text is drawn before the next timer wait.
        Refresh()

        Trace.WriteLine(My.Resources.Message & pUserMessage)

    End Sub


    ''' <summary>Kills the running instance of the assigned process.</summary>
    Private Sub ReapServer()

        ' Kill a running instance, if any, of the assigned process.
        ' Only a single running instance is killed.

        Try
            ' GetProcessesByName searches the local machine and expects the name without its
            ' extension. It returns an empty array when nothing matches.
            Dim pRunningProcessesOnSpecifiedName() As Process = Process.GetProcessesByName(processToKillName)

            'Process it.
            If pRunningProcessesOnSpecifiedName.Length = 1 Then

                ' Kill returns without waiting for the process to end. The exec delay is the only
                ' gap before the new start.
                pRunningProcessesOnSpecifiedName(0).Kill()

                Trace.WriteLine(My.Resources.ReapSvrActiveInstanceTerminating & processToKillName)

            Else
                Trace.WriteLine(My.Resources.ReapSvrHostTerminateRangeExceeded1Pre & processToKillName _
                 & My.Resources.ReapSvrHostTerminateRangeExceeded1Suffix & pRunningProcessesOnSpecifiedName.Length)

            End If

        Catch ex As InvalidOperationException
            Trace.WriteLine(My.Resources.ReapSvrActivateHostTerminateSlot & processToKillName)
            Trace.WriteLine(My.Resources.SystemError & ex.Message)


        Catch ex As NotSupportedException
            Trace.WriteLine(My.Resources.ReapSvrActivateHostTerminateSlot & processToKillName)
            Trace.WriteLine(My.Resources.SystemError & ex.Message)
        Catch ex As System.ComponentModel.Win32Exception
            Trace.WriteLine(My.Resources.ReapSvrActivateHostTerminateSlot & processToKillName)
            Trace.WriteLine(My.Resources.SystemError & ex.Message)
        End Try

        Return

    End Sub

    ''' <summary>Exits the application.</summary>
    Public Shared Sub ExitApplication()

        'The primary way in which we close and exit
        'the program.
        Trace.WriteLine(My.Resources.ExitingState)
        ' Shared so it can be called without a form instance. Application.Exit closes every open
        ' form and ends the message loop.
        Application.Exit()

    End Sub

    ''' <summary>Parses an interval in milliseconds from text.</summary>
    ''' <param name="timeText">The text that presumably contains the
    ''' interval.</param>
    ''' <returns>The parsed interval, or the default interval when the text
    ''' is missing, invalid or out of range.</returns>
    Public Shared Function ParseInterval(ByVal timeText As String) As Integer

        Dim defaultTimeInterval As Integer = 3000

        'Handle missing text here.
        If timeText Is Nothing Then
            Return defaultTimeInterval

        ElseIf timeText.Length = 0 Then
            Return defaultTimeInterval
        End If

        Dim pWorkTime As Integer

        Try

            ' The Integer style allows surrounding white space and a leading sign. A negative
            ' value parses, then falls below the range.
            pWorkTime = Integer.Parse(timeText.Trim, Globalization.NumberStyles.Integer, _
                                      System.Globalization.CultureInfo.InvariantCulture)

            ' The accepted range is 100 to 360000 inclusive (six minutes). Example: "50" gives
            ' 3000, "360000" gives 360000, "360001" gives 3000.
            If pWorkTime < lastKnownShortTimeInterval Or pWorkTime > lastKnownLongTimeInterval Then
                Return defaultTimeInterval

            Else
                Return pWorkTime
            End If

        Catch ex As ArgumentNullException
            Trace.WriteLine(My.Resources.ConversionInputEmpty & timeText)
            Trace.WriteLine(My.Resources.ConversionErrorDetail & ex.Message)

        Catch ex As FormatException
            ' Non-numeric text and values beyond Int32 end here, and both fall through to the
            ' default.
            Trace.WriteLine(My.Resources.ConversionInputEmpty & timeText)
            Trace.WriteLine(My.Resources.ConversionErrorDetail & ex.Message)

        Catch ex As OverflowException
            Trace.WriteLine(My.Resources.ConversionInputEmpty & timeText)
            Trace.WriteLine(My.Resources.ConversionErrorDetail & ex.Message)
        End Try

        Return defaultTimeInterval

    End Function


#End Region

End Class
