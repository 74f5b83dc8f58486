''' <summary>
''' A small floating toolbar with a draggable caption, a close label and five toggle buttons laid
''' out in one row under the caption. Load creates and styles the buttons, puts the shared APPMODEL
''' into the Over mode to match the checked Move button, and then calls CultureChanged.
''' CultureChanged loads the localized texts, sizes each button from its text, chains the buttons
''' left to right and sizes the form to fit them. Clicking a button makes it the only checked one
''' and writes the matching mode to APPMODEL. The four align buttons then also ask the controller to
''' align the selected student icons and replace the selection area, which closing the form does as
''' well.
''' </summary>
Public Class frmAlignTools

    Dim WithEvents btnRight As New CmdButton.CmdButton
    Dim WithEvents btnLeft As New CmdButton.CmdButton
    Dim WithEvents btnBottom As New CmdButton.CmdButton
    Dim WithEvents btnTop As New CmdButton.CmdButton
    Dim WithEvents btnMove As New CmdButton.CmdButton

    ''' <summary>
    ''' Cursor position inside the caption when the left button went down; drags subtract it so the
    ''' grabbed point stays under the cursor.
    ''' </summary>
    Dim m_pMoveOffset As Point
    ''' <summary>
    ''' Set on a left mouse-down on the caption and never cleared in this class, so once set,
    ''' dragging depends only on the left-button test.
    ''' </summary>
    Dim m_bMoving As Boolean

    Private Sub frmAlignTools_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = BRAND.APPBG_COLOR
        lblCaption.BackColor = BRAND.APPTEXT_COLOR

        ' Only btnMove starts checked and gets its location here; the other buttons are placed by
        ' CultureChanged once their widths are known.
        With btnMove
            .ButtonText = ""
            Me.Controls.Add(btnMove)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = 3
            .ButtonClickBehavior = 1
            ' The y offset equal to the caption height puts the button row directly below the
            ' caption.
            .Location = New Point(0, lblCaption.Height)
            .ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_CHECKED
            .ButtonAutoWidth = False
            .Name = "btnMove"
        End With

        With btnTop
            .ButtonText = ""
            Me.Controls.Add(btnTop)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = 3
            .ButtonClickBehavior = 1
            .ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
            .ButtonAutoWidth = False
            .Name = "btnTop"
        End With

        With btnBottom
            .ButtonText = ""
            Me.Controls.Add(btnBottom)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = 3
            .ButtonClickBehavior = 1
            .ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
            .ButtonAutoWidth = False
            .Name = "btnBottom"
        End With

        With btnLeft
            .ButtonText = ""
            Me.Controls.Add(btnLeft)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = 3
            .ButtonClickBehavior = 1
            .ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
            .ButtonAutoWidth = False
            .Name = "btnLeft"
        End With

        With btnRight
            .ButtonText = ""
            Me.Controls.Add(btnRight)
            .Parent = Me
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonCornerStyle = 3
            .ButtonClickBehavior = 1
            .ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
            .ButtonAutoWidth = False
            .Name = "btnRight"
        End With

        lblClose.BackColor = lblCaption.BackColor

        ' The close label is later placed at the top right over the caption area, so it must be in
        ' front of the caption.
        lblClose.BringToFront()

        APPMODEL.StudentAlignmentMode = BrandPridelio.TutorCommon.AlignmentMode.Over

        ' Must run after every button is added, because it reads their sizes to lay out the row
        ' and the form.
        CultureChanged()
    End Sub

    ''' <summary>
    ''' Recomputes texts and layout, so it can be called again whenever the language changes. The
    ''' order matters because each button starts at the previous button's Left + Width. For example,
    ''' a text measured at 40 gives a ButtonWidth of 60.
    ''' </summary>
    Public Sub CultureChanged()

        lblCaption.Text = LOCAL.Text("STUD_ALIGN_TITLE", "Move and Align student icons")

        btnMove.ButtonText = LOCAL.Text("STUD_ALIGN_BTN_MOVE", "Move")
        btnMove.ButtonToolTip = LOCAL.Text("STUD_ALIGN_TTIP_MOVE", "Move selected student icons")
        btnMove.ButtonWidth = GetTextLength(btnMove.ButtonText) + 20
        btnMove.ButtonRefresh()

        btnTop.ButtonText = LOCAL.Text("STUD_ALIGN_BTN_TOPS", "Align Top")
        btnTop.ButtonToolTip = LOCAL.Text("STUD_ALIGN_TTIP_TOP", "Align icons by the topmost border")
        btnTop.ButtonWidth = GetTextLength(btnTop.ButtonText) + 20
        btnTop.Location = New Point(btnMove.Left + btnMove.Width, lblCaption.Height)
        btnTop.ButtonRefresh()

        btnBottom.ButtonText = LOCAL.Text("STUD_ALIGN_BTN_BOTTOMS", "Align Bottom")
        btnBottom.ButtonToolTip = LOCAL.Text("STUD_ALIGN_TTIP_BOTTOM", "Align icons by the most bottom border")
        btnBottom.ButtonWidth = GetTextLength(btnBottom.ButtonText) + 20
        btnBottom.Location = New Point(btnTop.Left + btnTop.Width, lblCaption.Height)
        btnBottom.ButtonRefresh()

        btnLeft.ButtonText = LOCAL.Text("STUD_ALIGN_BTN_LEFTS", "Align Left")
        btnLeft.ButtonToolTip = LOCAL.Text("STUD_ALIGN_TTIP_LEFT", "Align icons by the leftmost border")
        btnLeft.ButtonWidth = GetTextLength(btnLeft.ButtonText) + 20
        btnLeft.Location = New Point(btnBottom.Left + btnBottom.Width, lblCaption.Height)
        btnLeft.ButtonRefresh()

        btnRight.ButtonText = LOCAL.Text("STUD_ALIGN_BTN_RIGHTS", "Align Right")
        btnRight.ButtonToolTip = LOCAL.Text("STUD_ALIGN_TTIP_RIGHT", "Align icons by the rightmost border")
        btnRight.ButtonWidth = GetTextLength(btnRight.ButtonText) + 20
        btnRight.Location = New Point(btnLeft.Left + btnLeft.Width, lblCaption.Height)
        btnRight.ButtonRefresh()

        ' The form ends at the right edge of the last button and at the bottom of the row, so it
        ' exactly wraps the caption and one row of buttons.
        Width = btnRight.Left + btnRight.Width
        Height = btnRight.Top + btnRight.Height

        ' Depends on the Width set just above: 5 px in from the right edge and 3 px down.
        lblClose.Location = New Point(Me.Width - lblClose.Width - 5, 3)
        ToolTip1.SetToolTip(lblClose, LOCAL.Text("STUD_ALIGN_TTIP_CLOSE", "Close"))

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Acts like a radio group: every button except the sender is unchecked before the sender is
    ''' checked, so exactly one stays checked.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object) Handles btnMove.ButtonMouseClick, btnBottom.ButtonMouseClick, btnLeft.ButtonMouseClick, btnRight.ButtonMouseClick, btnTop.ButtonMouseClick
        Dim cButton As CmdButton.CmdButton = sender

        If Not cButton Is btnMove Then
            btnMove.ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
        End If

        If Not cButton Is btnBottom Then
            btnBottom.ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
        End If

        If Not cButton Is btnLeft Then
            btnLeft.ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
        End If

        If Not cButton Is btnRight Then
            btnRight.ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
        End If

        If Not cButton Is btnTop Then
            btnTop.ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_UNCHECKED
        End If


        cButton.ButtonState = CmdButton.CmdButton.ButtonStateType.STATE_CHECKED
        cButton.Focus()

        ' Dispatches on the Name strings assigned in Load, so renaming a button there silently
        ' drops its case.
        Select Case cButton.Name
            Case "btnMove"
                APPMODEL.StudentAlignmentMode = BrandPridelio.TutorCommon.AlignmentMode.Over
                ' Move only switches the mode; it skips the alignment and leaves the selection
                ' area alone.
                Exit Sub

            Case "btnBottom"
                APPMODEL.StudentAlignmentMode = BrandPridelio.TutorCommon.AlignmentMode.Bottom

            Case "btnLeft"
                APPMODEL.StudentAlignmentMode = BrandPridelio.TutorCommon.AlignmentMode.Left

            Case "btnRight"
                APPMODEL.StudentAlignmentMode = BrandPridelio.TutorCommon.AlignmentMode.Right

            Case "btnTop"
                APPMODEL.StudentAlignmentMode = BrandPridelio.TutorCommon.AlignmentMode.Top

        End Select

        ' Aligns the selection using the mode just written to APPMODEL.
        APPMODEL.Controller.AlignSelectedStudentIcons()

        Dim tmpRect As New clsRectangleArea

        ' A new, empty-constructed area replaces the current selection after each align.
        APPMODEL.StudentSelectionArea = tmpRect
    End Sub

    Private Sub lblCaption_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCaption.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' e.X and e.Y are relative to the caption label, not to the screen.
            m_pMoveOffset.X = e.X
            m_pMoveOffset.Y = e.Y
            m_bMoving = True
        End If
    End Sub

    Private Sub lblCaption_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCaption.MouseMove
        Dim pTmp As Point

        If e.Button = Windows.Forms.MouseButtons.Left And m_bMoving Then
            ' The label moves with the form, so its coordinates stay relative to the grab point.
            ' For example, with Left 100, a grab at x 10 and a move to e.X 25, the new Left is 100
            ' + 25 - 10 = 115.
            pTmp.X = Me.Left + e.X - m_pMoveOffset.X
            pTmp.Y = Me.Top + e.Y - m_pMoveOffset.Y
            Me.Location = pTmp

        End If

    End Sub

    Private Sub lblClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseMove
        ' Grays the label as a hover cue only while no mouse button is held.
        If e.Button = Windows.Forms.MouseButtons.None Then
            lblClose.ForeColor = Color.LightGray
            lblClose.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' Restores the normal white once the cursor leaves the label.
    ''' </summary>
    Private Sub lblClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClose.MouseLeave
        lblClose.ForeColor = Color.White
        lblClose.Refresh()
    End Sub

    Private Sub lblClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            lblClose.ForeColor = Color.LightGray
            lblClose.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The close acts on the left-button release, not the press. Like the align buttons, it first
    ''' replaces the selection area with a new one.
    ''' </summary>
    Private Sub lblClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim tmpRect As New clsRectangleArea

            APPMODEL.StudentSelectionArea = tmpRect

            Me.Close()
        End If
    End Sub

End Class
