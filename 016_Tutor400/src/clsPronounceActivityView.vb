Option Strict On
Option Explicit On

Imports GUICommon.Enums

''' <summary>
''' Teacher view of this activity: the base activity view's panel, start, pause, end, recording
''' and collection; Start starts, pauses and continues the activity, End ends it.
''' </summary>
Public Class clsPronounceActivityView
    Inherits clsActivityView

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As Object) Handles btnStartActivity.ButtonMouseClick
        StartPauseOrContinue()
    End Sub

    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As Object) Handles btnEndActivity.ButtonMouseClick
        Session.State = SessionStates.Stopped
    End Sub

    Friend Overrides Sub SessionStateChanged(ByVal iState As SessionStates)
        MyBase.SessionStateChanged(iState)
        ShowStartAndEnd(iState)
    End Sub

    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        ShowStartAndEnd(Session.State)
    End Sub

    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()
        ShowStartAndEnd(Session.State)
    End Sub
End Class
