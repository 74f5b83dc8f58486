' The suite's image button (namespace CmdButton), used by TxtInput and Tutor400. It paints a background
' from ButtonImageList by state, an icon from ButtonIconList and its text, and raises ButtonMouseClick
' when clicked. A toggle button flips ButtonState before it raises the event. It never takes focus, so
' clicking it leaves the focus where it was.
Imports System.Drawing.Drawing2D

''' <summary>Icon numbers of ButtonIconList; callers cast their own icon enums to it.</summary>
Public Enum NIcon
    None = -1
End Enum

Public Class CmdButton
    Inherits Control

    ''' <summary>
    ''' A button is up or down. The callers name the two states in many ways: every other name is
    ''' an alias of Up or Down.
    ''' </summary>
    Public Enum ButtonStateType
        Up = 0
        Down = 1

        Normal = Up
        NormalButton = Up
        StateUp = Up
        StateOff = Up
        NotSelected = Up
        OUT = Up
        None = Up
        NonActive = Up
        Disabled = Up
        BtnState_Normal = Up
        STATE_UNCHECKED = Up
        BUTTON_STATE_OFF = Up
        CBS_Normal = Up
        ButtonState0 = Up
        stNormal = Up
        bsUp = Up
        bstUp = Up
        btnStateUp = Up

        Pushed = Down
        PushedButton = Down
        StateDown = Down
        StateOn = Down
        Selected = Down
        [IN] = Down
        Active = Down
        Favourite1 = Down
        Checked = Down
        BtnState_Hilighted = Down
        STATE_CHECKED = Down
        BUTTON_STATE_ON = Down
        CBS_Down = Down
        ButtonState2 = Down
        stDown = Down
        bsDown = Down
        bstDown = Down
        btnStateDown = Down
    End Enum

    ''' <summary>
    ''' A push button stays up after a click; a toggle button flips between up and down. Every
    ''' other name is an alias of Normal or ToggleButton.
    ''' </summary>
    Public Enum ButtonClickBehaveType
        Normal = 0
        ToggleButton = 1

        PushButtonWithImage = Normal
        MouseClick = Normal
        SingleClick = Normal
        OneClick = Normal
        OneShot = Normal
        ButtonMomentary = Normal
        ButtonOneStateOnly = Normal
        BEHAVE_PUSH = Normal

        Toggle = ToggleButton
        PushButtonOnly = ToggleButton
        ToggledClicks = ToggleButton
        SemiToggleButton = ToggleButton
        StatePress = ToggleButton
        RadioButton = ToggleButton
        ButtonStateSwitch = ToggleButton
        ButtonRemainsPressed = ToggleButton
        PlayPause = ToggleButton
        Menu = ToggleButton
        sbAutoStateSwitch = ToggleButton
        bcbToggle = ToggleButton
        BtnBehave_Toggle = ToggleButton
        BEHAVE_SWITCH = ToggleButton
    End Enum

    ''' <summary>Which ends of the button have rounded corners (left 1, right 2).</summary>
    Public Enum ButtonCornersRoundingStyle
        Rectangle = 0
        LeftTopBottom = 1
        RightTopBottom = 2
        Both = 3
    End Enum

    ''' <summary>Raised after a click; a toggle button has already flipped its state.</summary>
    Public Event ButtonMouseClick(ByVal sender As Object)

    ' Background images by index: 0 up, 1 up under the mouse, 2 down, 3 disabled.
    Private Const IMAGE_UP As Integer = 0
    Private Const IMAGE_HOVER As Integer = 1
    Private Const IMAGE_DOWN As Integer = 2
    Private Const IMAGE_DISABLED As Integer = 3
    Private Const CORNER_DIAMETER As Integer = 6

    Private m_oImageList As ImageList
    Private m_oIconList As ImageList
    Private m_iIconIndex As Integer = NIcon.None
    Private m_oIconLocation As New Point(4, 2)
    Private m_eState As ButtonStateType = ButtonStateType.Up
    Private m_eClickBehavior As ButtonClickBehaveType = ButtonClickBehaveType.Normal
    Private m_eCornerStyle As ButtonCornersRoundingStyle = ButtonCornersRoundingStyle.Both
    Private m_eTextAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Private m_bAutoWidth As Boolean = True
    Private m_iButtonWidth As Integer
    Private m_bBorderLeft As Boolean
    Private m_bBorderRight As Boolean
    Private m_bBorderTop As Boolean
    Private m_bBorderBottom As Boolean
    Private m_sToolTip As String = ""
    Private ReadOnly m_oToolTip As New ToolTip
    Private m_bMouseOver As Boolean
    Private m_bMousePressed As Boolean

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.Selectable, False)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        TabStop = False
        Size = New Size(75, 20)
    End Sub

    Public Property ButtonText() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The background images; the button takes their height, and their width unless ButtonAutoWidth is off.</summary>
    Public Property ButtonImageList() As ImageList
        Get
            Return m_oImageList
        End Get
        Set(ByVal value As ImageList)
            m_oImageList = value
            ButtonRefresh()
        End Set
    End Property

    Public Property ButtonIconList() As ImageList
        Get
            Return m_oIconList
        End Get
        Set(ByVal value As ImageList)
            m_oIconList = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The icon of ButtonIconList to show; NIcon.None shows none.</summary>
    Public Property ButtonIconIndex() As Integer
        Get
            Return m_iIconIndex
        End Get
        Set(ByVal value As Integer)
            m_iIconIndex = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonIconLocation() As Point
        Get
            Return m_oIconLocation
        End Get
        Set(ByVal value As Point)
            m_oIconLocation = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonToolTip() As String
        Get
            Return m_sToolTip
        End Get
        Set(ByVal value As String)
            m_sToolTip = If(value, "")
            m_oToolTip.SetToolTip(Me, m_sToolTip)
        End Set
    End Property

    Public Property ButtonState() As ButtonStateType
        Get
            Return m_eState
        End Get
        Set(ByVal value As ButtonStateType)
            m_eState = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonClickBehavior() As ButtonClickBehaveType
        Get
            Return m_eClickBehavior
        End Get
        Set(ByVal value As ButtonClickBehaveType)
            m_eClickBehavior = value
        End Set
    End Property

    ''' <summary>On (the default), the button is as wide as its images; off, it is ButtonWidth wide.</summary>
    Public Property ButtonAutoWidth() As Boolean
        Get
            Return m_bAutoWidth
        End Get
        Set(ByVal value As Boolean)
            m_bAutoWidth = value
            ButtonRefresh()
        End Set
    End Property

    Public Property ButtonWidth() As Integer
        Get
            Return Width
        End Get
        Set(ByVal value As Integer)
            m_iButtonWidth = value
            ButtonRefresh()
        End Set
    End Property

    Public Property ButtonBorderLeft() As Boolean
        Get
            Return m_bBorderLeft
        End Get
        Set(ByVal value As Boolean)
            m_bBorderLeft = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonBorderRight() As Boolean
        Get
            Return m_bBorderRight
        End Get
        Set(ByVal value As Boolean)
            m_bBorderRight = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonBorderTop() As Boolean
        Get
            Return m_bBorderTop
        End Get
        Set(ByVal value As Boolean)
            m_bBorderTop = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonBorderBottom() As Boolean
        Get
            Return m_bBorderBottom
        End Get
        Set(ByVal value As Boolean)
            m_bBorderBottom = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonCornerStyle() As ButtonCornersRoundingStyle
        Get
            Return m_eCornerStyle
        End Get
        Set(ByVal value As ButtonCornersRoundingStyle)
            m_eCornerStyle = value
            RoundCorners()
        End Set
    End Property

    Public Property ButtonTextAlign() As ContentAlignment
        Get
            Return m_eTextAlign
        End Get
        Set(ByVal value As ContentAlignment)
            m_eTextAlign = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Sizes the button from its images and ButtonWidth and repaints it.</summary>
    Public Sub ButtonRefresh()
        Dim oSize As Size = If(m_oImageList Is Nothing, Size, m_oImageList.ImageSize)
        If Not m_bAutoWidth AndAlso m_iButtonWidth > 0 Then oSize.Width = m_iButtonWidth
        Size = oSize
        Invalidate()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        RoundCorners()
    End Sub

    ''' <summary>Clips the ends that ButtonCornerStyle names to rounded corners.</summary>
    Private Sub RoundCorners()
        Dim bLeft As Boolean = (m_eCornerStyle And ButtonCornersRoundingStyle.LeftTopBottom) <> 0
        Dim bRight As Boolean = (m_eCornerStyle And ButtonCornersRoundingStyle.RightTopBottom) <> 0
        Dim d As Integer = CORNER_DIAMETER
        Dim oPath As New GraphicsPath
        If bLeft Then oPath.AddArc(0, 0, d, d, 180, 90) Else oPath.AddLine(0, 0, 0, 0)
        If bRight Then oPath.AddArc(Width - d, 0, d, d, 270, 90) Else oPath.AddLine(Width, 0, Width, 0)
        If bRight Then oPath.AddArc(Width - d, Height - d, d, d, 0, 90) Else oPath.AddLine(Width, Height, Width, Height)
        If bLeft Then oPath.AddArc(0, Height - d, d, d, 90, 90) Else oPath.AddLine(0, Height, 0, Height)
        oPath.CloseFigure()
        Region = New Region(oPath)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Exit Sub
        m_bMousePressed = True
        Invalidate()
    End Sub

    ''' <summary>A left button released over the button clicks it; released elsewhere it does nothing.</summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Left OrElse Not m_bMousePressed Then Exit Sub
        m_bMousePressed = False
        Invalidate()
        If Not ClientRectangle.Contains(e.Location) Then Exit Sub
        If m_eClickBehavior = ButtonClickBehaveType.ToggleButton Then
            ButtonState = If(m_eState = ButtonStateType.Up, ButtonStateType.Down, ButtonStateType.Up)
        End If
        RaiseEvent ButtonMouseClick(Me)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        m_bMouseOver = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        m_bMouseOver = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        If m_oImageList IsNot Nothing AndAlso m_oImageList.Images.Count > 0 Then
            Dim iImage As Integer = IMAGE_UP
            If Not Enabled Then
                iImage = IMAGE_DISABLED
            ElseIf m_bMousePressed OrElse m_eState = ButtonStateType.Down Then
                iImage = IMAGE_DOWN
            ElseIf m_bMouseOver Then
                iImage = IMAGE_HOVER
            End If
            g.DrawImage(m_oImageList.Images(Math.Min(iImage, m_oImageList.Images.Count - 1)), ClientRectangle)
        End If

        Dim oTextRect As Rectangle = ClientRectangle
        If m_oIconList IsNot Nothing AndAlso m_iIconIndex >= 0 AndAlso m_iIconIndex < m_oIconList.Images.Count Then
            m_oIconList.Draw(g, m_oIconLocation, m_iIconIndex)
            oTextRect = Rectangle.FromLTRB(m_oIconLocation.X + m_oIconList.ImageSize.Width, 0, Width, Height)
        End If

        ' ContentAlignment holds one bit per cell: 1, 2, 4 in the top row, times 16 per row below.
        Dim iAlign As Integer = CInt(m_eTextAlign)
        Dim iRow As Integer = If(iAlign < 16, 0, If(iAlign < 256, 1, 2))
        Using oFormat As New StringFormat()
            oFormat.Alignment = CType((iAlign >> (4 * iRow)) \ 2, StringAlignment)
            oFormat.LineAlignment = CType(iRow, StringAlignment)
            Using oBrush As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
                g.DrawString(Text, Font, oBrush, oTextRect, oFormat)
            End Using
        End Using

        Using oPen As New Pen(SystemColors.ControlDark)
            If m_bBorderLeft Then g.DrawLine(oPen, 0, 0, 0, Height - 1)
            If m_bBorderRight Then g.DrawLine(oPen, Width - 1, 0, Width - 1, Height - 1)
            If m_bBorderTop Then g.DrawLine(oPen, 0, 0, Width - 1, 0)
            If m_bBorderBottom Then g.DrawLine(oPen, 0, Height - 1, Width - 1, Height - 1)
        End Using
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then m_oToolTip.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
