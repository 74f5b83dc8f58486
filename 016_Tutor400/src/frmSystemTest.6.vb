' Runs a repeatable browser open/close test and a live memory, handle and thread monitor for the
' current process on this test form. The Start/Stop checkbox logs the test settings and calls
' UtilTestLoop once at once, then again on each tmrWebTest tick. Each pass flips the master and/or
' session browser to the opposite state and advances the shared m_iWebLoop counter, which is
' written to the log on stop. The memory monitor stores its baseline in the "Start" labels and
' compares later readings against them.
Option Strict Off
Option Explicit On

Imports BrandPridelio
Imports BrandPridelio.TutorCommon
Imports Pridelio.GUICommon
Imports CMCCommon

Partial Public Class frmSystemTest
    Inherits System.Windows.Forms.Form

    Private Enum AudioTestStates
        Idle
        AllCall_ON
        AllCall_OFF
        SessionCall_ON
        SessionCall_OFF
        StudentTest
    End Enum

    Private Enum StudAudioTestStates
        Monitor_ON = 1
        Monitor_OFF = 2
        Discuss_ON = 3
        Discuss_OFF = 4
    End Enum

#Region "Command button procedures"

    Private Delegate Sub ThumbNailResponseReceived_Delegate(oStud As clsUser, bStart As Boolean)

#End Region

#Region "Checkbox procedures"

    ''' <summary>
    ''' Acts as a Start/Stop toggle. The Static locals survive between the checked and unchecked
    ''' events, so the stop branch can report the start time and elapsed time recorded by the start
    ''' branch.
    ''' </summary>
    Private Sub chkUtil_CheckedChanged(sender As Object, e As EventArgs) Handles chkUtil.CheckedChanged

        Dim dtStartTime As Date
        Static sStartTime As String
        Static sTestTime As String
        Static dtFirstHitTime As Long

        Dim oSpan As TimeSpan
        Dim sDays As String = ""

        If chkUtil.Checked Then

            'Start the test
            APPLOG.WriteLine()
            APPLOG.WriteLine("##### SystemTest/Utilities test started ####")
            APPLOG.WriteLine("Session:               " & TestSession.Label & "  ID: " & TestSession.ID.ToString)
            APPLOG.WriteLine("Interval               " & txtWebInterval.Text & "s")
            APPLOG.WriteLine("Master browser test    " & chkWebMaster.Checked.ToString.ToUpper)
            APPLOG.WriteLine("Session browser test   " & chkWebSession.Checked.ToString.ToUpper)
            APPLOG.WriteLine()

            chkUtil.Text = "Stop"
            chkUtil.BackColor = Color.Pink
            dtStartTime = New Date(Now.Ticks)

            sStartTime = dtStartTime.ToShortTimeString & "   " & dtStartTime.ToShortDateString
            lblWebTestStartTime.Text = "Test started:  " & sStartTime
            ' Elapsed time is measured from this tick count, not from dtStartTime, which is local
            ' and lost when the handler returns.
            dtFirstHitTime = Now.Ticks
            m_iWebLoop = 0
            ' The first pass runs now, so loop 0 happens before any timer interval has passed.
            UtilTestLoop()
            ' Seconds become milliseconds through Val: "2.5" gives 2500. Text that is not a
            ' number, or zero, gives 0, so the timer stays off and only the single immediate pass
            ' runs.
            Dim iWebInterval As Integer = CInt(Val(txtWebInterval.Text) * 1000)
            If iWebInterval > 0 Then
                tmrWebTest.Interval = iWebInterval
                tmrWebTest.Enabled = True
            End If

        Else
            chkUtil.Text = "Start"
            chkUtil.BackColor = Color.Transparent

            tmrWebTest.Enabled = False
            ' For example, 90061 elapsed seconds produce "1 Days  01:01:01". The day part is left
            ' out when it is zero.
            oSpan = New TimeSpan(Now.Ticks - dtFirstHitTime)
            If oSpan.Duration.Days > 0 Then sDays = oSpan.Duration.Days.ToString & " Days  "
            sTestTime = sDays & oSpan.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & oSpan.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & oSpan.Duration.Seconds.ToString.PadLeft(2, "0"c)
            lblWebTestStartTime.Text = "Test time:  " & sTestTime

            'Output to utility log file....
            lblUtilStatus.Text = ""
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("Test started: " & sStartTime)
            APPLOG.WriteLine("Test time:    " & sTestTime)
            APPLOG.WriteLine("Test loops:   " & m_iWebLoop)
            APPLOG.WriteLine("------------------------")
            APPLOG.WriteLine("##### SystemTest/Utilities test ended ####")
            APPLOG.WriteLine()

        End If

    End Sub


    Private Sub chkCollect_CheckedChanged(sender As Object, e As EventArgs) Handles chkCollect.CheckedChanged
        Dim sPath As String

        ' The link is enabled, and shows the path, only when a collection path is set.
        lnkCollectionFolder.Enabled = APPMODEL.StudentFilesCollectionPath.Length > 0
        sPath = "Collection folder not defined"
        lnkCollectionFolder.Text = IIf(APPMODEL.StudentFilesCollectionPath.Length > 0, APPMODEL.StudentFilesCollectionPath, sPath)

        ' The track, file type, discard and interrupt controls are enabled only while collection
        ' is checked.
        gbTracks.Enabled = chkCollect.Checked
        gbFileType.Enabled = chkCollect.Checked
        chkDiscard.Enabled = chkCollect.Checked
        txtInterrupt.Enabled = chkCollect.Checked

    End Sub

#End Region

#Region "Listbox procedures"

#End Region

#Region "Textbox procedures"

#End Region

#Region "Timer events"

    Private Sub tmrWebTest_Tick(sender As Object, e As EventArgs) Handles tmrWebTest.Tick

        UtilTestLoop()

    End Sub

    ''' <summary>
    ''' Each call flips every selected browser. An open browser is closed and a closed one is
    ''' opened, so successive timer ticks alternate open and close.
    ''' </summary>
    Private Sub UtilTestLoop()

        Dim oState As STM.Objects.IStateList
        Dim bOpen As Boolean

        If chkWebMaster.Checked = True Then
            ' The master browser counts as open when a state entry exists at its path in the
            ' workstation user's state list.
            oState = DirectCast(MYWORKSTATION.STMUser, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Browser.Master._Path)
            bOpen = Not (oState Is Nothing)

            If bOpen Then
                lblUtilStatus.Text = "Closing MasterBrowser..."
            Else
                lblUtilStatus.Text = "Opening MasterBrowser..."
            End If
            MySTM.MasterBrowser(TestSession, Not bOpen)
        End If

        If chkWebSession.Checked = True Then
            bOpen = TestSession.is_externalapp(etUtilType.BROWSER)

            If bOpen Then
                lblUtilStatus.Text = "Closing session browser..."
            Else
                lblUtilStatus.Text = "Opening session browser..."
            End If

            MySTM.Browser(TestSession, Not bOpen)
        End If

        ' The label shows the count before it is incremented, so the first pass displays "Loop:
        ' 0".
        lblUtilLoop.Text = "Loop:  " & m_iWebLoop
        m_iWebLoop += 1

    End Sub

    ''' <summary>
    ''' Runs one pass by hand. It shares m_iWebLoop with the timed test, so manual passes are
    ''' included in the logged loop count.
    ''' </summary>
    Private Sub btnUtilSingleTest_Click(sender As Object, e As EventArgs) Handles btnUtilSingleTest.Click

        UtilTestLoop()

    End Sub

#End Region

    Private Sub tmrMemory_Tick(sender As Object, e As EventArgs) Handles tmrMemory.Tick
        ' The first tick captures the baseline, and every later tick only updates the current
        ' values.
        Static bFirst As Boolean = True

        UpdateMemoryValues(bFirst)
        bFirst = False

    End Sub

    ''' <summary>
    ''' The timer is paused while the counters are read and turned back on at the end, so the next
    ''' interval starts after this update finishes. Baselines live only as label text and are read
    ''' back with Val for the comparisons.
    ''' </summary>
    Private Sub UpdateMemoryValues(bReset As Boolean)
        Dim oPC As System.Diagnostics.PerformanceCounter
        Dim oProc As Process

        Dim sStart As Integer
        Dim sCur As Integer
        Dim sDiff As Integer
        Dim sDiffPerc As Double

        tmrMemory.Enabled = False
        oProc = Process.GetCurrentProcess
        ' Windows XP reads the plain "Working Set" counter. Every other OS version reads "Working
        ' Set - Private".
        If APPMODEL.OSVersion = WinOSVersion.WinOSXp Then
            oPC = New System.Diagnostics.PerformanceCounter("Process", "Working Set", oProc.ProcessName)
            lblMemCaption.Text = "Mem Usage"
        Else
            oPC = New System.Diagnostics.PerformanceCounter("Process", "Working Set - Private", oProc.ProcessName)
            lblMemCaption.Text = "Memory (Private working set)"
        End If

        If bReset Then
            lblMemStart.Text = oPC.RawValue.ToString
            lblMemCur.Text = lblMemStart.Text

            lblHandlesStart.Text = oProc.HandleCount.ToString
            lblHandlesCur.Text = lblHandlesStart.Text

            lblThreadsStart.Text = oProc.Threads.Count.ToString
            lblThreadsCur.Text = lblThreadsStart.Text

            lblPID.Text = "PID: " & oProc.Id.ToString
        Else
            lblMemCur.Text = oPC.RawValue.ToString
            lblHandlesCur.Text = oProc.HandleCount.ToString
            lblThreadsCur.Text = oProc.Threads.Count.ToString
        End If

        'Memory
        sStart = Val(lblMemStart.Text)
        sCur = Val(lblMemCur.Text)
        sDiff = sCur - sStart
        ' For example, a start of 40,000,000 bytes and a current value of 41,024,000 bytes show
        ' "1000 k" and "2.6 %".
        sDiffPerc = (sDiff / sStart) * 100
        lblMemDiff.Text = Math.Round(sDiff / 1024, 0).ToString & " k"
        lblMemPercent.Text = Math.Round(sDiffPerc, 1) & " %"

        'Handles
        sStart = Val(lblHandlesStart.Text)
        sCur = Val(lblHandlesCur.Text)
        sDiff = sCur - sStart
        sDiffPerc = (sDiff / sStart) * 100
        lblHandlesDiff.Text = sDiff.ToString
        lblHandlesPercent.Text = Math.Round(sDiffPerc, 1) & " %"

        'Threads
        sStart = Val(lblThreadsStart.Text)
        sCur = Val(lblThreadsCur.Text)
        sDiff = sCur - sStart
        sDiffPerc = (sDiff / sStart) * 100
        lblThreadsDiff.Text = sDiff.ToString
        lblThreadsPercent.Text = Math.Round(sDiffPerc, 1) & " %"

        oPC.Dispose()
        oProc.Dispose()

        tmrMemory.Enabled = True

    End Sub

    ''' <summary>
    ''' Makes the current memory, handle and thread values the new baseline, so all differences
    ''' restart from zero.
    ''' </summary>
    Private Sub btnMemSet_Click(sender As Object, e As EventArgs) Handles btnMemSet.Click

        UpdateMemoryValues(True)

    End Sub

End Class
