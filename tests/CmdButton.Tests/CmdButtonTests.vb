' The click rules of the button: a toggle button flips before ButtonMouseClick, a push button stays up,
' and a release off the button is no click. (That a click leaves the focus alone is tested with TxtInput.)
Public Class CmdButtonTests

    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202

    ''' <summary>Sends a left press and release at (x, 5) through the control's own message handling.</summary>
    Friend Shared Sub ClickAt(ByVal button As Control, ByVal x As Integer)
        Dim oWndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each iMsg As Integer In {WM_LBUTTONDOWN, WM_LBUTTONUP}
            Dim oMsg As Message = Message.Create(button.Handle, iMsg, New IntPtr(If(iMsg = WM_LBUTTONDOWN, 1, 0)), New IntPtr((5 << 16) Or (x And &HFFFF)))
            oWndProc.Invoke(button, New Object() {oMsg})
        Next
    End Sub

    Private Shared Function NewButton(ByVal behavior As Global.CmdButton.CmdButton.ButtonClickBehaveType, ByVal seen As List(Of Global.CmdButton.CmdButton.ButtonStateType)) As Global.CmdButton.CmdButton
        Dim oButton As New Global.CmdButton.CmdButton With {.ButtonClickBehavior = behavior}
        AddHandler oButton.ButtonMouseClick, Sub(sender) seen.Add(DirectCast(sender, Global.CmdButton.CmdButton).ButtonState)
        Return oButton
    End Function

    <Fact>
    Public Sub ToggleButtonFlipsBeforeItRaisesTheClick()
        Dim seen As New List(Of Global.CmdButton.CmdButton.ButtonStateType)
        Using oButton = NewButton(Global.CmdButton.CmdButton.ButtonClickBehaveType.StatePress, seen)
            ClickAt(oButton, 5)
            ClickAt(oButton, 5)
            Assert.Equal({Global.CmdButton.CmdButton.ButtonStateType.StateOn, Global.CmdButton.CmdButton.ButtonStateType.StateOff}, seen.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PushButtonStaysUpAndReleaseOffTheButtonIsNoClick()
        Dim seen As New List(Of Global.CmdButton.CmdButton.ButtonStateType)
        Using oButton = NewButton(Global.CmdButton.CmdButton.ButtonClickBehaveType.MouseClick, seen)
            ClickAt(oButton, 5)
            ClickAt(oButton, oButton.Width + 10)
            Assert.Equal({Global.CmdButton.CmdButton.ButtonStateType.Normal}, seen.ToArray())
            Assert.Equal(Global.CmdButton.CmdButton.ButtonStateType.Up, oButton.ButtonState)
        End Using
    End Sub

End Class
