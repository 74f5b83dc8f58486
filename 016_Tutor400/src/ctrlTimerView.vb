' Provides a countdown timer editor: three numeric spinners for hours, minutes and seconds, a
' toggle button that turns the countdown on and off, a checkbox for ending the activity when the
' timer elapses, and a read-only label showing the running value. Spinner handlers carry overflow
' and borrow between neighbouring units, using a shared nesting counter so that a cascade of
' changes reports PropertyTimerValueChanged from the outermost handler only. The countdown state
' is kept in the toggle button's state, which is created at Load, so before Load the countdown
' reads as off.
Imports CmdButton.CmdButton

Public Class ctrlTimerView

    Friend WithEvents btnStart As CmdButton.CmdButton
    Public Event PropertyCountDownChanged(ByVal bValue As Boolean)
    Public Event PropertyTimerValueChanged(ByVal spanValue As TimeSpan)
    Public Event PropertyEndActivityOnElapsedChanged(ByVal bValue As Boolean)

#Region "Properties"

    ''' <summary>
    ''' Nesting depth of spinner handlers. Each handler increments it on entry and decrements it on
    ''' exit, and only a handler that brings it back to zero raises the change event.
    ''' </summary>
    Private iEditingValues As Integer = 0
    ''' <summary>
    ''' Snapshot of the spinner values, refreshed on every read of TimerValue. TimerValueHasChanged
    ''' compares the current spinners against it.
    ''' </summary>
    Private dTimerValue As TimeSpan

    Public WriteOnly Property ActiveTimerValue As TimeSpan
        Set(value As TimeSpan)
            lblActiveTimerValue.Text = value.ToString("hh\:mm\:ss")
        End Set
    End Property
    Private ReadOnly Property TimerValueHasChanged As Boolean
        Get
            Return New TimeSpan(Convert.ToInt32(numHours.Value), Convert.ToInt32(numMinutes.Value), Convert.ToInt32(numSeconds.Value)) <> dTimerValue
        End Get
    End Property
    Property TimerValue As TimeSpan
        Get
            dTimerValue = New TimeSpan(Convert.ToInt32(numHours.Value), Convert.ToInt32(numMinutes.Value), Convert.ToInt32(numSeconds.Value))
            Return dTimerValue
        End Get
        Set(value As TimeSpan)
            ' Only the Hours part is kept, so whole days are dropped (1 day 2 hours shows as
            ' 02:00:00). Each assignment fires its spinner's handler, so listeners may get several
            ' change events before the explicit one below.
            numSeconds.Value = CType(value.Seconds, Decimal)
            numMinutes.Value = CType(value.Minutes, Decimal)
            numHours.Value = CType(value.Hours, Decimal)
            RaiseEvent PropertyTimerValueChanged(value)
        End Set
    End Property
    Property EndActivityOnElapsed As Boolean
        Get
            Return chkStopActivity.Checked
        End Get
        Set(value As Boolean)
            ' When called from chkStopActivity_CheckedChanged the box already matches, so only the
            ' event is raised.
            If (chkStopActivity.Checked) <> value Then chkStopActivity.Checked = value
            RaiseEvent PropertyEndActivityOnElapsedChanged(value)
        End Set
    End Property
    Public Property CountdownEnabled As Boolean
        Get
            ' Before Load creates btnStart this reads False.
            If btnStart IsNot Nothing Then Return btnStart.ButtonState = ButtonStateType.stDown
            Return False
        End Get
        Set(value As Boolean)
            If btnStart IsNot Nothing Then
                If value = False And btnStart.ButtonState = ButtonStateType.stDown Then btnStart.ButtonState = ButtonStateType.stNormal
                If value = True And btnStart.ButtonState = ButtonStateType.stNormal Then btnStart.ButtonState = ButtonStateType.stDown
            End If
            UpdateTexts()
            ' Raises the timer event only if the spinners moved since the last snapshot and no
            ' spinner handler is in progress. Reading TimerValue here also refreshes that
            ' snapshot.
            If (TimerValueHasChanged And iEditingValues = 0) Then RaiseEvent PropertyTimerValueChanged(TimerValue)
            RaiseEvent PropertyCountDownChanged(value)
        End Set
    End Property

#End Region

#Region "GUI Event Handlers"

    Private Sub numSeconds_ValueChanged(sender As Object, e As EventArgs) Handles numSeconds.ValueChanged
        '   numSeconds, numMinutes, and numHours concur this method to increment/decrement timer values
        '   iEditingValues is used to make numMinutes.ValueChanged() not run when this procedure changes numMinutes.Value
        '   when numMinutes.ValueChanged() runs it insures proper timer values are set to numHours
        iEditingValues += 1

        ' Borrow from minutes, e.g. 0:01:00 decremented gives 0:00:59. At 1:00:00, minutes drops
        ' to -1, and the nested minutes handler borrows an hour, giving 0:59:59. At 0:00:00
        ' seconds stays at 0.
        If numSeconds.Value = -1 Then     'we're decrementing yet the 'seconds' LEDs are at <0
            If numMinutes.Value <> 0 Or numHours.Value <> 0 Then  'are the 'minutes' or 'hours' LEDs at >0?
                numSeconds.Value = 59
                numMinutes.Value -= 1
            Else
                numSeconds.Value = 0   'then set 'seconds' to 0
            End If
        End If

        ' Carry into minutes, e.g. 0:59:59 incremented gives seconds 60, then minutes 60 in the
        ' nested handler, ending at 1:00:00.
        If numSeconds.Value = 60 Then     'we're incrementing yet the 'seconds' LEDs are at 60
            numMinutes.Value += 1
            numSeconds.Value = 0   'then set 'seconds' to 0
        End If

        iEditingValues -= 1
        ' Nested handler runs see a count above zero and stay silent, so one user step yields one
        ' event.
        If iEditingValues = 0 Then RaiseEvent PropertyTimerValueChanged(TimerValue)
    End Sub

    Private Sub numMinutes_ValueChanged(sender As Object, e As EventArgs) Handles numMinutes.ValueChanged
        '   numSeconds, numMinutes, and numHours concur to increment/decrement timer values
        '   iEditingValues is used to make numMinutes.ValueChanged() not run when numSeconds.ValueChanged makes changes
        iEditingValues += 1

        If numMinutes.Value = -1 Then     'we're decrementing yet the 'minutes' LEDs are at 0
            If numHours.Value <> 0 Then   'are the 'hours' LEDs at >0?
                numMinutes.Value = 59
                numHours.Value -= 1
            Else
                numMinutes.Value = 0
            End If
        End If

        If numMinutes.Value = 60 Then     'we're incrementing yet the 'minutes' LEDs are at 60
            numHours.Value += 1
            numMinutes.Value = 0            'then set 'minutes' to 0
        End If

        iEditingValues -= 1
        ' Still above zero when nested inside numSeconds_ValueChanged, which then raises the event
        ' itself.
        If iEditingValues = 0 Then RaiseEvent PropertyTimerValueChanged(TimerValue)
    End Sub

    Private Sub numHours_ValueChanged(sender As Object, e As EventArgs) Handles numHours.ValueChanged
        ' Hours has no carry. It only reports the change when it was not set by a minutes borrow
        ' or carry.
        If iEditingValues = 0 Then RaiseEvent PropertyTimerValueChanged(TimerValue)
    End Sub

    Private Sub chkStopActivity_CheckedChanged(sender As Object, e As EventArgs) Handles chkStopActivity.CheckedChanged
        ' Routes the click through the property so that PropertyEndActivityOnElapsedChanged is
        ' raised.
        EndActivityOnElapsed = chkStopActivity.Checked
    End Sub
    Private Sub ctrlTimerView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btnStart = New CmdButton.CmdButton
        With btnStart
            pnlStartButton.Controls.Add(btnStart)
            .Parent = pnlStartButton
            .ButtonImageList = modMain.BRAND.ilstButton150_20
            .ButtonText = modMain.LOCAL.Text("TIMER_BTN_START", "Start")
            ' Centres the button horizontally, e.g. a 200 pixel panel and a 150 pixel button give
            ' x = 25.
            .Location = New Point(CType((.Parent.Width - .Width) / 2, Integer), 0)
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.sbAutoStateSwitch
        End With

        lblActiveTimerValue.ForeColor = modMain.BRAND.APPTEXT_COLOR
        pnlStartButton.BackColor = Me.BackColor

        Label1.Text = modMain.LOCAL.Text("TIMER_LABEL_HOURS", "Hours")
        Label2.Text = modMain.LOCAL.Text("TIMER_LABEL_MINUTES", "Minutes")
        Label3.Text = modMain.LOCAL.Text("TIMER_LABEL_SECONDS", "Seconds")
        chkStopActivity.Text = modMain.LOCAL.Text("TIMER_CHK_STOPACTIVITY", "Stop activity on elapsed")
        lblActiveTimer.Text = modMain.LOCAL.Text("TIMER_LABEL_ACTIVE", "Active timer")

        ' The countdown is off at this point, so the active timer label is hidden and the spinners
        ' are editable.
        ToggleActiveTimer()
    End Sub
    Private Sub btnStart_ButtonMouseClick(sender As Object) Handles btnStart.ButtonMouseClick
        Dim bCountdown As Boolean = (btnStart.ButtonState = ButtonStateType.stDown)
        ' Goes through the property so that texts, spinner locking and events follow the button's
        ' new state.
        CountdownEnabled = bCountdown
    End Sub
    ''' <summary>
    ''' While counting down, the spinners are locked and the running value is shown. Otherwise the
    ''' reverse applies.
    ''' </summary>
    Private Sub ToggleActiveTimer()
        If CountdownEnabled Then
            lblActiveTimer.Visible = True
            lblActiveTimerValue.Visible = True

            numHours.ReadOnly = True
            numMinutes.ReadOnly = True
            numSeconds.ReadOnly = True

            numHours.Enabled = False
            numMinutes.Enabled = False
            numSeconds.Enabled = False
        Else
            lblActiveTimer.Visible = False
            lblActiveTimerValue.Visible = False
            numHours.ReadOnly = False
            numMinutes.ReadOnly = False
            numSeconds.ReadOnly = False

            numHours.Enabled = True
            numMinutes.Enabled = True
            numSeconds.Enabled = True
        End If
    End Sub
    Private Sub UpdateTexts()
        ' Skipped before Load. Callers such as Reset then rely on their own ToggleActiveTimer
        ' call.
        If btnStart IsNot Nothing Then
            If CountdownEnabled Then
                btnStart.ButtonText = modMain.LOCAL.Text("TIMER_BTN_STOP", "Stop")
            Else
                btnStart.ButtonText = modMain.LOCAL.Text("TIMER_BTN_START", "Start")
            End If
            ToggleActiveTimer()
        End If
    End Sub
#End Region

    Friend Sub Reset()
        ' Setting the value first lets the countdown setter compare spinners against a fresh
        ' snapshot. The final ToggleActiveTimer covers the case where btnStart does not yet exist.
        TimerValue = TimeSpan.FromMinutes(30)    'HARDCODED DEFAULT VALUE
        CountdownEnabled = False
        ToggleActiveTimer()
    End Sub

End Class
