''' <summary>
''' Measures elapsed time and an optional countdown for an activity, reporting both through Tick
''' events and a bound ctrlTimerView. A Windows Forms timer drives RaiseTick, which builds an
''' ActivityTimerEventArgs snapshot, raises Tick, and then writes the countdown into the view.
''' ElapsedTimeValue holds the start and pause moments, and dateTimerEnds holds the absolute
''' countdown end. Pausing freezes both values, and resuming shifts both forward by the paused time.
''' Changes made in the view flow back through its property-changed events into CountDown,
''' EndActivityOnElapsed and EndTimerAfter.
''' </summary>
Public Class clsActivityTimer
    Public ReadOnly Property CountdownTimerValue() As TimeSpan
        Get
            If Enabled Then
                ' This subtracts the frozen-or-live Now from the end moment and clamps the result
                ' at zero. For example, an end of 10:05:00 at 10:03:30 gives 1:30, and after
                ' 10:05:00 it gives 0.
                Return New TimeSpan(Math.Max((dateTimerEnds - elapsedTime.Now).Ticks, TimeSpan.Zero.Ticks))
            Else
                Return TimeSpan.Zero
            End If
        End Get
    End Property
    Public ReadOnly Property Elapsed() As TimeSpan
        Get
            If Enabled Then
                Return elapsedTime.Elapsed
            Else
                Return TimeSpan.Zero
            End If
        End Get
    End Property

#Region "Internal classes"
    ''' <summary>
    ''' The pause clock. Now is frozen at datePaused while paused, so Elapsed stops growing until
    ''' the clock resumes.
    ''' </summary>
    Public Class ElapsedTimeValue
        Private dateStarted As Date
        Private datePaused As Date
        Private bPaused As Boolean
        Public Sub New()
            Reset()
        End Sub
        Public ReadOnly Property Now() As DateTime
            Get
                If bPaused Then
                    Return datePaused
                Else
                    Return Date.Now
                End If
            End Get
        End Property
        Public ReadOnly Property Elapsed() As TimeSpan
            Get
                Return Now - dateStarted
            End Get
        End Property
        Public Property Paused() As Boolean
            Get
                Return bPaused
            End Get
            Set(ByVal value As Boolean)
                If value <> bPaused Then
                    If value Then
                        datePaused = Date.Now
                    Else
                        ' Me.Elapsed is read while bPaused is still True, so it equals datePaused
                        ' minus dateStarted. For example, a start at 10:00, a pause at 10:02 and a
                        ' resume at 10:05 move dateStarted to 10:03, which keeps Elapsed at 2
                        ' minutes. Setting bPaused first would lose the paused interval.
                        dateStarted = Date.Now - Me.Elapsed
                    End If
                    bPaused = value
                End If
            End Set
        End Property
        Public Sub Reset()
            ' Reset also clears any pause, so enabling the timer always starts unpaused from zero.
            dateStarted = Date.Now
            datePaused = dateStarted
            bPaused = False
        End Sub
    End Class

    Public Class ActivityTimerEventArgs
        Inherits EventArgs
        Sub New()
            ElapsedTime = TimeSpan.Zero
            CountdownTime = TimeSpan.Zero
            StopActivity = False
            ShowStudents = False
        End Sub
        ''' <summary>
        ''' The constructor takes one snapshot of the timer. StopActivity is set only when the timer
        ''' is enabled, counting down, set to end the activity, and the remaining time has reached
        ''' zero. When the countdown hits zero without EndActivityOnElapsed, the second branch
        ''' reports a countdown of zero without stopping.
        ''' </summary>
        Sub New(ByRef tmr As clsActivityTimer)
            Dim elapsed As TimeSpan
            Dim countdown As TimeSpan

            elapsed = tmr.Elapsed
            countdown = tmr.CountdownTimerValue

            If tmr.Enabled AndAlso tmr.EndActivityOnElapsed AndAlso tmr.CountDown AndAlso countdown <= TimeSpan.Zero Then
                ' countdown has ended
                StopActivity = True
                CountdownTime = TimeSpan.Zero
                ShowStudents = tmr.CountDown
            ElseIf tmr.Enabled Then
                ' need to display time normally
                StopActivity = False
                If tmr.CountDown Then
                    CountdownTime = countdown
                Else
                    CountdownTime = TimeSpan.Zero
                End If
                ShowStudents = tmr.CountDown
            Else
                ' timer disabled
                StopActivity = False
                CountdownTime = TimeSpan.Zero
                ShowStudents = False
            End If
            ElapsedTime = elapsed
        End Sub
        Private _currentValue As TimeSpan
        Private _elapsed As TimeSpan
        ''' <summary>
        ''' ElapsedTime is stored in _currentValue and CountdownTime in _elapsed, so the field names
        ''' do not match the values they hold.
        ''' </summary>
        Public Property ElapsedTime() As TimeSpan
            Get
                Return _currentValue
            End Get
            Set(ByVal Value As TimeSpan)
                _currentValue = Value
            End Set
        End Property
        Public Property CountdownTime() As TimeSpan
            Get
                Return _elapsed
            End Get
            Set(ByVal Value As TimeSpan)
                _elapsed = Value
            End Set
        End Property

        Private _showStudents As Boolean
        Public Property ShowStudents() As Boolean
            Get
                Return _showStudents
            End Get
            Set(ByVal Value As Boolean)
                _showStudents = Value
            End Set
        End Property

        Private _stopActivity As Boolean
        Public Property StopActivity() As Boolean
            Get
                Return _stopActivity
            End Get
            Set(ByVal Value As Boolean)
                _stopActivity = Value
            End Set
        End Property
    End Class
#End Region

#Region "New control code"
    Public WithEvents View As ctrlTimerView
    Private WithEvents Tmr As New System.Windows.Forms.Timer
    Public Event Tick(ByVal sender As Object, ByVal e As ActivityTimerEventArgs)
    Public Event Ended(ByVal sender As Object, ByVal e As EventArgs)

    Private elapsedTime As ElapsedTimeValue

    Public Property Enabled() As Boolean
        Get
            Return Tmr.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' The setter only acts on a real change. Enabling resets the elapsed clock and then
            ' ticks. Disabling stops the Forms timer, resets the view and raises Ended with
            ' Nothing as its arguments.
            If Tmr.Enabled <> Value Then
                If Value = True Then
                    elapsedTime.Reset()
                    Tmr.Enabled = True
                Else
                    Tmr.Enabled = False
                    View.Reset()
                End If
                If Value Then RaiseTick()
                If Not Value Then RaiseEvent Ended(Me, Nothing)
            End If
        End Set
    End Property

    Public Property Paused() As Boolean
        Get
            Return elapsedTime.Paused
        End Get
        Set(ByVal value As Boolean)
            ' The Forms timer keeps ticking while paused. Ticks just report frozen values.
            ' On resume the countdown end moves later by the time spent paused.
            If Not value AndAlso elapsedTime.Paused AndAlso bCountDown Then
                ' This line must run before elapsedTime is unpaused, while elapsedTime.Now is
                ' still the pause moment. Then Date.Now minus that moment is the paused time, and
                ' adding it keeps the remaining countdown unchanged.
                dateTimerEnds = dateTimerEnds + (Date.Now - elapsedTime.Now)
            End If
            elapsedTime.Paused = value
        End Set
    End Property
    Public Property Interval() As Integer
        Get
            Return Tmr.Interval
        End Get
        Set(ByVal Value As Integer)
            Tmr.Interval = Value
        End Set
    End Property

    Private bCountDown As Boolean
    Private dateTimerEnds As Date
    Private timeDuration As TimeSpan
    Public Property EndTimerAfter() As TimeSpan
        Get
            Return timeDuration
        End Get
        Set(ByVal Value As TimeSpan)
            ' Only the duration is stored. dateTimerEnds is recalculated when CountDown is next
            ' set, so a running countdown keeps its old end until then.
            timeDuration = Value
            RaiseTick()
        End Set
    End Property

    Private _EndActivityOnElapsed As Boolean
    Public Property EndActivityOnElapsed() As Boolean
        Get
            Return _EndActivityOnElapsed
        End Get
        Set(ByVal Value As Boolean)
            _EndActivityOnElapsed = Value
        End Set
    End Property

    ' includes a degree of thread safety
    ' but may just drop events simply because threads are hitting this method simultaneously
    Private syncObj As Object
    Private Sub RaiseTick()
        Dim b As Boolean = False

        ' If the lock is not obtained within 10 ms, the tick is skipped without being raised.
        Threading.Monitor.TryEnter(syncObj, 10, b)
        ' try to get lock, wait up to 10ms
        If b Then
            Try

                ' Tick handlers receive the arguments before the view is updated, so any change
                ' they make to CountdownTime is what the view shows. Exceptions from handlers or
                ' from the view are swallowed by the empty Catch.
                Dim e As ActivityTimerEventArgs = New ActivityTimerEventArgs(Me)
                RaiseEvent Tick(Me, e)
                View.ActiveTimerValue = e.CountdownTime
            Catch
            Finally
                Threading.Monitor.Exit(syncObj)
            End Try
        End If
    End Sub

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
        RaiseTick()
    End Sub
    Public Sub New(ByVal view As ctrlTimerView)
        ' Taking the modulus keeps the seed within Integer range, so CInt cannot overflow.
        Dim rnd As New Random(CInt(Date.Now.Ticks Mod 2147483647L)) ' all this should give us a unique string (i think)
        syncObj = "TimerSyncRandomString" & rnd.Next
        ' Tmr.Enabled is set directly rather than through the Enabled property, so construction
        ' raises no Ended event and makes no View.Reset call.
        Tmr.Enabled = False
        elapsedTime = New ElapsedTimeValue
        ' Bind to view
        Me.View = view
        ' View, syncObj and elapsedTime must be set before this line, because the EndTimerAfter
        ' setter calls RaiseTick, which locks on syncObj and writes to View.
        EndTimerAfter = view.TimerValue
        EndActivityOnElapsed = view.EndActivityOnElapsed
    End Sub

    Public Property CountDown() As Boolean
        Get
            Return bCountDown
        End Get
        Set(ByVal Value As Boolean)
            ' The end moment is taken from elapsedTime.Now, so setting CountDown while paused
            ' counts from the pause moment, and the resume shift then applies. Setting it False
            ' makes the end Date.MaxValue, and the tick arguments then report a countdown of zero.
            If Value Then
                ' counting down, end time is Now + duration
                dateTimerEnds = elapsedTime.Now + EndTimerAfter
            Else
                ' not counting down, end time is maxvalue
                dateTimerEnds = Date.MaxValue
            End If
            bCountDown = Value
            RaiseTick()
        End Set
    End Property

    ''' <summary>
    ''' These handlers copy each view setting into the matching property, and each setter except
    ''' EndActivityOnElapsed raises an immediate tick.
    ''' </summary>
    Private Sub CountDownChangedHandler(ByVal v As Boolean) Handles View.PropertyCountDownChanged
        CountDown = v
    End Sub
    Private Sub EndActivityOnElapsedChangedHandler(ByVal v As Boolean) Handles View.PropertyEndActivityOnElapsedChanged
        EndActivityOnElapsed = v
    End Sub
    Private Sub TimerValueChangedChangedHandler(ByVal v As TimeSpan) Handles View.PropertyTimerValueChanged
        EndTimerAfter = v
    End Sub

#End Region


End Class
