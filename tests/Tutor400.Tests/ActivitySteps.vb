' The tutor's steps in the activity tests: clicks on the activity's panel and its dialogs, and the
' students' workstations setting their states, in the connected classroom of
' SessionActivitiesClassroom.
Imports System.Linq
Imports System.Threading
Imports Tutor400

Public Module ActivitySteps

    Private ReadOnly m_lstWaiting As New List(Of System.Windows.Forms.Timer)

    ''' <summary>
    ''' Clicks a button of the program's, by its field name, as the tutor does: once it and the panels
    ''' it stands on can be clicked (an activity's panel rests for a second after each start, pause
    ''' and end).
    ''' </summary>
    Public Sub Click(ByVal oOwner As Object, ByVal sButton As String)
        Dim oButton As Control = CType(Reach.Get(oOwner, sButton), Control)
        Dim dEnd As Date = Now.AddSeconds(3)
        Do Until Clickable(oButton) OrElse Now > dEnd
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Assert.True(Clickable(oButton), sButton & " cannot be clicked")
        If TypeOf oButton Is CmdButton.CmdButton Then
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)
            Reach.Call(oButton, "OnMouseDown", e)
            Reach.Call(oButton, "OnMouseUp", e)
            ' What the click handed on to the window's queue.
            Application.DoEvents()
        ElseIf TypeOf oButton Is Button Then
            CType(oButton, Button).PerformClick()
        Else
            Reach.Call(oButton, "OnClick", EventArgs.Empty)
        End If
        SessionActivitiesClassroom.Events.Deliver()
    End Sub

    Private Function Clickable(ByVal c As Control) As Boolean
        Do While c IsNot Nothing
            If Not c.Enabled Then Return False
            c = c.Parent
        Loop
        Return True
    End Function

    ''' <summary>A student's workstation sets one of its states, as the student's program does.</summary>
    Public Sub StudentSets(ByVal oStud As clsUser, ByVal sPath As String, ByVal oValue As Object)
        Dim oSTM As clsSTMController = CType(Reach.Global("MySTM"), clsSTMController)
        Dim oBag As New STM.Objects.PropertyBag
        oBag.SetProperty(sPath, oValue)
        oSTM.Statemanager.CommonOperations.SetState(oSTM.Classroom, oStud.STMUser, oBag)
        SessionActivitiesClassroom.Events.Deliver()
    End Sub

    ''' <summary>Does pAction to the next window that fits, once it shows: a dialog the next step opens.</summary>
    Public Sub OnWindow(ByVal pFits As Func(Of Form, Boolean), ByVal pAction As Action(Of Form))
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        m_lstWaiting.Add(tmr)
        AddHandler tmr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Visible AndAlso pFits(o))
                                 If f Is Nothing Then Return
                                 tmr.Dispose()
                                 pAction(f)
                             End Sub
        tmr.Start()
    End Sub

    Public Sub OnDialog(Of T As Form)(ByVal pAction As Action(Of T))
        OnWindow(Function(f) TypeOf f Is T, Sub(f) pAction(CType(f, T)))
    End Sub

    ''' <summary>Answers the next message box with its first button; its text goes to lstTexts.</summary>
    Public Sub OnMessage(ByVal lstTexts As List(Of String))
        OnWindow(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f)
                                                                     lstTexts.Add(CStr(Reach.Get(f, "msgbox_text")))
                                                                     f.Controls.OfType(Of Button).First().PerformClick()
                                                                 End Sub)
    End Sub

    ''' <summary>Stops waiting for the windows that did not show.</summary>
    Public Sub ForgetWindows()
        For Each tmr As System.Windows.Forms.Timer In m_lstWaiting
            tmr.Dispose()
        Next
        m_lstWaiting.Clear()
    End Sub

End Module
