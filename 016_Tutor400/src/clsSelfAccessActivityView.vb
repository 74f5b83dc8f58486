Option Strict On
Option Explicit On 

Public Class clsSelfAccessActivityView
    Inherits clsActivityView

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Initialize()
        MyBase.Initialize()
    End Sub

    Friend Overrides Sub SessionStateChanged(ByVal iState As GUICommon.Enums.SessionStates)
        MyBase.SessionStateChanged(iState)
        ' connection stuff (connect/disconnect) is handled by and done by the base class
        ' when a session is started
        ' so far nothing else is needed in this class

        ' after the initilization we must give the permission to the student
        ' to play/stop/pause/repeat himself
        If is_connection Then
            ' Zero clears the player lock. This runs only while connected, so a disconnected
            ' session is left as it is.
            Session.SetSTMProperty("player_locked", 0, True, False)
        End If
    End Sub
End Class
