Option Strict On
Option Explicit On

''' <summary>
''' Teacher view of this activity: the base activity view's panel, start, pause, end, recording
''' and collection; Start starts, pauses and continues the activity, End ends it.
''' </summary>
Public Class clsTutoringActivityView
    Inherits clsStartEndActivityView

    Public Sub New()
        MyBase.New()
    End Sub
End Class
