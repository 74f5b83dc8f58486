' InputCtrl, the inline editor: Enter and Apply accept, Escape and Cancel cancel, losing focus accepts,
' and each Show raises InputAccepted once, with the text as it was when the editor closed.
Public Class InputCtrlTests
    Implements IDisposable

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202

    Private ReadOnly m_oForm As New Form With {.ShowInTaskbar = False}
    Private ReadOnly m_oSource As New Label With {.Text = "old"}
    Private ReadOnly m_oOther As New TextBox With {.Top = 100}
    Private ReadOnly m_oInput As New TxtInput.InputCtrl
    Private ReadOnly m_colAccepted As New List(Of String)

    Public Sub New()
        m_oForm.Controls.AddRange(New Control() {m_oSource, m_oOther})
        m_oForm.Show()
        AddHandler m_oInput.InputAccepted, Sub(sender, e) m_colAccepted.Add(If(e.Canceled, "cancel:", "accept:") & e.Text & ":" & CType(e.Source, Control).Text)
        m_oInput.Show(m_oForm, m_oSource, New Point(0, 0), New Size(144, 20), "old")
        Application.DoEvents()
        TextBox.Text = "new"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oForm.Dispose()
    End Sub

    Private ReadOnly Property TextBox() As TextBox
        Get
            Return m_oInput.Controls.OfType(Of TextBox)().Single()
        End Get
    End Property

    ''' <summary>The apply button shows icon 0, the cancel button icon 1.</summary>
    Private Function Button(ByVal iIcon As Integer) As Global.CmdButton.CmdButton
        Return m_oInput.Controls.OfType(Of Global.CmdButton.CmdButton)().Single(Function(b) b.ButtonIconIndex = iIcon)
    End Function

    ''' <summary>Delivers a message through the control's own message handling, as the message loop would.</summary>
    Private Shared Sub Send(ByVal oControl As Control, ByVal iMsg As Integer, ByVal iWParam As Integer, ByVal iLParam As Integer)
        Dim oWndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        oWndProc.Invoke(oControl, New Object() {Message.Create(oControl.Handle, iMsg, New IntPtr(iWParam), New IntPtr(iLParam))})
        Application.DoEvents()
    End Sub

    Private Sub PressKey(ByVal eKey As Keys)
        Send(TextBox, WM_KEYDOWN, CInt(eKey), 1)
    End Sub

    Private Shared Sub Click(ByVal oButton As Control)
        Send(oButton, WM_LBUTTONDOWN, 1, (5 << 16) Or 5)
        Send(oButton, WM_LBUTTONUP, 0, (5 << 16) Or 5)
    End Sub

    <Fact>
    Public Sub EnterAcceptsTheTypedText()
        PressKey(Keys.Enter)
        Assert.Equal({"accept:new:old"}, m_colAccepted.ToArray())
        Assert.False(m_oInput.Visible)
    End Sub

    <Fact>
    Public Sub EscapeCancels()
        PressKey(Keys.Escape)
        Assert.Equal({"cancel:new:old"}, m_colAccepted.ToArray())
    End Sub

    <Fact>
    Public Sub ApplyButtonAccepts()
        Click(Button(0))
        Assert.Equal({"accept:new:old"}, m_colAccepted.ToArray())
    End Sub

    ''' <summary>The click must not move the focus first, or losing it would accept before the cancel.</summary>
    <Fact>
    Public Sub CancelButtonCancelsOnce()
        Click(Button(1))
        Assert.Equal({"cancel:new:old"}, m_colAccepted.ToArray())
    End Sub

    <Fact>
    Public Sub LosingFocusAcceptsAndLaterKeysDoNothing()
        m_oOther.Focus()
        Application.DoEvents()
        PressKey(Keys.Escape)
        Assert.Equal({"accept:new:old"}, m_colAccepted.ToArray())
    End Sub

    <Fact>
    Public Sub NoSourceShowsNothing()
        Dim oInput As New TxtInput.InputCtrl
        oInput.Show(m_oForm, Nothing, New Point(0, 0), New Size(144, 20), "x")
        Assert.Null(oInput.Parent)
        oInput.Dispose()
    End Sub

End Class
