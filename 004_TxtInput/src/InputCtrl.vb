''' <summary>
''' InputCtrl is a pop-up text editor laid over a parent control, with the EventArgs class carrying
''' its result. Show sizes and places it, puts cancel and apply buttons to the right of the text
''' box, and arms it by clearing the closing flag. The apply and cancel buttons, the Enter and
''' Escape keys, and the text box losing focus each set Canceled and call CloseInput. CloseInput
''' hides the control, copies the text into the single shared EventArgs and raises InputAccepted.
''' </summary>
Public Class EventArgs
    Private m_Parent As Object
    Private m_Source As Object
    Private m_Canceled As Boolean
    Private m_Text As String = ""
    Public Property Parent() As Object
        Get
            Parent = m_Parent
        End Get
        Set(ByVal value As Object)
            m_Parent = value
        End Set
    End Property
    Public Property Source() As Object
        Get
            Source = m_Source
        End Get
        Set(ByVal value As Object)
            m_Source = value
        End Set
    End Property
    Public Property Canceled() As Boolean
        Get
            Canceled = m_Canceled
        End Get
        Set(ByVal value As Boolean)
            m_Canceled = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Text = m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property
End Class
Partial Public Class InputCtrl

    ''' <summary>
    ''' Starts True so focus or key events before the first Show raise nothing, and CloseInput sets
    ''' it again so only the first trigger after each Show closes the input.
    ''' </summary>
    Private m_bClosing As Boolean = True
    ''' <summary>
    ''' One instance is reused for every Show, so its Parent, Source, Canceled and Text are
    ''' overwritten each time rather than a fresh object being passed.
    ''' </summary>
    Private eArgs As New EventArgs
    Public Event InputAccepted(ByVal sender As Object, ByVal e As EventArgs)
    Private WithEvents btnApply As New CmdButton.CmdButton
    Private WithEvents btnCancel As New CmdButton.CmdButton

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub Show(ByVal parent As System.Windows.Forms.Control, ByVal source As System.Windows.Forms.Control, ByVal location As System.Drawing.Point, ByVal size As System.Drawing.Size, ByVal text As String)
        ' A missing parent or source returns without showing, leaving the closing flag unchanged.
        If parent Is Nothing Then Exit Sub
        If source Is Nothing Then Exit Sub
        If text Is Nothing Then text = ""
        eArgs.Parent = parent
        eArgs.Source = source
        With btnCancel
            Me.Controls.Add(btnCancel)
            .ButtonText = ""
            .ButtonImageList = ilstButton30_20
            .ButtonIconList = ilstButtonIcons
            .ButtonIconIndex = 1
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            ' Cancel sits against the right edge and apply sits to its left, for example width 200
            ' with 30-wide buttons gives cancel at 169 and apply at 139.
            .Location = New Point(size.Width - .Width - 1, 0)
            .Parent = Me
            .BringToFront()
        End With
        With btnApply
            Me.Controls.Add(btnApply)
            .ButtonText = ""
            .ButtonImageList = ilstButton30_20
            .ButtonIconList = ilstButtonIcons
            .ButtonIconIndex = 0
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .Location = New Point(btnCancel.Left - .Width, 0)
            .Parent = Me
            .BringToFront()
        End With

        If text Is Nothing Then text = ""
        With txtInputCtrl
            .Text = text
            ' The text box takes the width the two buttons leave, which is 140 in the example
            ' above.
            .Width = size.Width - btnCancel.Width - btnApply.Width
            .Height = size.Height
            .BringToFront()
        End With
        Me.Size = size
        Me.Location = location
        Me.Parent = parent
        Me.BackColor = parent.BackColor
        txtInputCtrl.Focus()
        Me.Visible = True
        Me.BringToFront()
        Me.Focus()
        ' Cleared only after the Focus calls, so a LostFocus raised while focus moves during Show
        ' hits the guard and is ignored.
        m_bClosing = False
    End Sub
    Private Sub CloseInput()
        If m_bClosing Then Exit Sub
        m_bClosing = True
        ' Hidden and flagged before the event is raised, so a handler that calls Show again starts
        ' from a closed state.
        Me.Visible = False
        eArgs.Text = txtInputCtrl.Text
        RaiseEvent InputAccepted(Me, eArgs)

    End Sub
    Public Property ApplyButtonTooltip() As String
        Get
            Return btnApply.ButtonToolTip
        End Get
        Set(ByVal Value As String)
            btnApply.ButtonToolTip = Value
        End Set
    End Property
    Public Property CancelButtonTooltip() As String
        Get
            Return btnCancel.ButtonToolTip
        End Get
        Set(ByVal Value As String)
            btnCancel.ButtonToolTip = Value
        End Set
    End Property
    Private Sub btnApply_ButtonMouseClick(ByVal sender As Object) Handles btnApply.ButtonMouseClick
        ' Canceled is set before CloseInput because CloseInput sends the shared args as they
        ' stand.
        eArgs.Canceled = False
        CloseInput()
    End Sub
    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        eArgs.Canceled = True
        CloseInput()
    End Sub
    Private Sub txtInputCtrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInputCtrl.LostFocus
        If m_bClosing Then Exit Sub
        eArgs.Canceled = False
        CloseInput()
    End Sub
    Private Sub txtInputCtrl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInputCtrl.KeyDown
        ' Enter accepts and Escape cancels, and each one first checks the closing flag so a second
        ' key press after closing raises nothing.
        If e.KeyCode = Keys.Enter Then
            If m_bClosing Then Exit Sub
            eArgs.Canceled = False
            CloseInput()
        End If
        If e.KeyCode = Keys.Escape Then
            If m_bClosing Then Exit Sub
            eArgs.Canceled = True
            CloseInput()
        End If
    End Sub

End Class
