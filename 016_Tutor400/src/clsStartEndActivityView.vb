Imports GUICommon.Enums

''' <summary>
''' Start and End for the views that run their activity with the panel's two buttons alone: Start
''' starts the activity, then pauses and continues it; End ends it. The base view's state handling
''' does the rest (locks, recording, media source, collection).
''' </summary>
Public MustInherit Class clsStartEndActivityView
    Inherits clsActivityView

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

    ''' <summary>
    ''' A stopped activity starts once the session has students and, where the activity has a
    ''' media source list, the source is chosen and ready.
    ''' </summary>
    Private Sub StartPauseOrContinue()
        Select Case Session.State
            Case SessionStates.Paused
                EndActiveCalls()
                Session.State = SessionStates.Active
            Case SessionStates.Active
                Session.State = SessionStates.Paused
            Case Else
                If IsStudentsInSession() AndAlso (Not Model.SourceCombo OrElse IsMediaSourceSelected()) AndAlso IsAudioSourceReady() Then
                    Session.State = SessionStates.Active
                End If
        End Select
    End Sub

    ''' <summary>Start is usable while connected and names its next step; End while the activity runs or is paused.</summary>
    Private Sub ShowStartAndEnd(ByVal iState As SessionStates)
        btnStartActivity.Enabled = APPMODEL.Connected
        btnEndActivity.Enabled = APPMODEL.Connected AndAlso (iState = SessionStates.Active OrElse iState = SessionStates.Paused)
        Select Case iState
            Case SessionStates.Active
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case SessionStates.Paused
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case Else
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        End Select
    End Sub

End Class
