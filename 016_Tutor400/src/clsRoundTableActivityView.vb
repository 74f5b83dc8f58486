Option Strict On
Option Explicit On

''' <summary>
''' Teacher view of this activity: the base activity view's panel, start, pause, end, recording
''' and collection, with nothing of its own added.
''' </summary>
Public Class clsRoundTableActivityView
    Inherits clsActivityView

    Public Sub New()
        MyBase.New()
    End Sub
End Class
