' Shows a dialog for closing launched files, offering whether students may save first and whether
' copied files are removed, plus, in the two "keep" modes, a choice between closing and leaving
' files open. The caller sets Type, Caption and InfoText before showing it, because Load lays out
' the panels and picks texts from m_Type. Clicking the close button copies the checkbox and radio
' states into the read-only properties and returns DialogResult.Yes. Cancel returns
' DialogResult.Cancel and leaves those properties False, so callers should read them only after
' Yes.
Imports CmdButton

Public Class frmFileCloseDialog
    ''' <summary>
    ''' CloseOnly shows the info label, CloseOrKeep adds the close/leave radio panel with Cancel,
    ''' and CloseOrKeepNotCancelable adds the radio panel without Cancel.
    ''' </summary>
    Public Enum CloseType
        CloseOnly = 0
        CloseOrKeep = 1
        CloseOrKeepNotCancelable = 2
    End Enum
    ''' <summary>
    ''' Both buttons are built in code and parented to pnlBottom in Load; WithEvents lets the
    ''' Handles clauses below receive their ButtonMouseClick.
    ''' </summary>
    Private WithEvents btnCancel As New CmdButton.CmdButton
    Private WithEvents btnCloseFiles As New CmdButton.CmdButton

    Private m_bAllowSave As Boolean
    Private m_bDeleteFiles As Boolean
    Private m_bLeaveFilesOpen As Boolean
    ''' <summary>
    ''' Layout falls back to the CloseOnly arrangement if the caller never sets Type.
    ''' </summary>
    Private m_Type As CloseType = CloseType.CloseOnly
    Private CAPTION_BG_COLOR As System.Drawing.Color = modMain.BRAND.CurrentBrand.BackGroundColor()
    Public ReadOnly Property AllowSave() As Boolean
        Get
            Return m_bAllowSave
        End Get
    End Property

    Public ReadOnly Property DeleteFiles() As Boolean
        Get
            Return m_bDeleteFiles
        End Get
    End Property

    Public ReadOnly Property LeaveFilesOpen() As Boolean
        Get
            Return m_bLeaveFilesOpen
        End Get
    End Property

    Public WriteOnly Property Caption() As String
        Set(ByVal Value As String)
            lblCaption.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Only read by Load and CultureChanged, so setting it after the form has loaded does not
    ''' change the layout.
    ''' </summary>
    Public WriteOnly Property [Type]() As CloseType
        Set(ByVal value As CloseType)
            m_Type = value
        End Set
    End Property

    Public WriteOnly Property InfoText() As String
        Set(ByVal value As String)
            lblInfo.Text = value
        End Set
    End Property

    Private Sub frmFileCloseDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR

        lblCaption.Location = New System.Drawing.Point(15, 10)
        ' Stacks caption panel, radio panel and group box top to bottom, each placed at the
        ' previous one's Top + Height.
        If m_Type = CloseType.CloseOrKeep Or m_Type = CloseType.CloseOrKeepNotCancelable Then
            lblCaption.Height = 60

            pnlCaption.Size = lblCaption.Size

            pnlCloseType.Location = New System.Drawing.Point(pnlCaption.Left, pnlCaption.Top + pnlCaption.Height)
            pnlCloseType.Visible = True

            gbChoises.Location = New System.Drawing.Point(pnlCloseType.Left, pnlCloseType.Top + pnlCloseType.Height)

            ' The not-cancelable mode hides Cancel, so the user can only leave through Apply.
            btnCancel.Visible = (m_Type = CloseType.CloseOrKeep)
            lblCaption.TextAlign = System.Drawing.ContentAlignment.TopLeft
        End If
        ' The info label sits under the caption, and the caption panel grows to its bottom edge so
        ' the group box lands below it.
        If m_Type = CloseType.CloseOnly Then
            lblInfo.Location = New System.Drawing.Point(lblCaption.Left, lblCaption.Top + lblCaption.Height)
            lblInfo.Visible = True
            pnlCaption.Height = lblInfo.Top + lblInfo.Height

            gbChoises.Location = New System.Drawing.Point(pnlCaption.Left, pnlCaption.Top + pnlCaption.Height)
        End If

        pnlCaption.BackColor = CAPTION_BG_COLOR
        pnlCaption.Dock = DockStyle.Top

        pnlBottom.BackColor = pnlCaption.BackColor
        pnlBottom.Dock = DockStyle.Bottom

        With btnCloseFiles
            pnlBottom.Controls.Add(btnCloseFiles)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton150_20
            ' Right-aligns the close button with a 15-pixel margin; Cancel then sits 5 pixels to
            ' its left on the same row.
            .Left = .Parent.Width - .Width - 15
            .Top = 15
        End With

        With btnCancel
            pnlBottom.Controls.Add(btnCancel)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            .Left = btnCloseFiles.Left - .Width - 5
            .Top = btnCloseFiles.Top
        End With

        ' Removing copied files is offered only when files were launched in
        ' copy-to-client-and-delete mode.
        chkDeleteFile.Enabled = APPMODEL.FileLaunchMode = GUICommon.eFlmFileLaunchMode.eFLMCopyFilesToClientAndDeleteOnClientQ

        ' Form height ends 80 pixels below the group box, leaving room for the bottom-docked
        ' button panel.
        Me.Height = gbChoises.Top + gbChoises.Height + 80

        ' Runs after layout because the keep modes relabel the close button "Apply" and need the
        ' radio texts.
        CultureChanged()

        btnCloseFiles.Select()
    End Sub

    Friend Sub CultureChanged()
        chkAllowSave.Text = LOCAL.Text("FILECLOSE_ALLOWSAVE", "Allow students save their work before closing")
        chkDeleteFile.Text = LOCAL.Text("FILECLOSE_REMOVE_COPIEDFILES", "Remove copied files from student PC")
        btnCancel.ButtonText = LOCAL.Text("FILECLOSE_BTN_CANCEL", "Cancel")
        btnCloseFiles.ButtonText = LOCAL.Text("FILECLOSE_BTN_CLOSEFILES", "Close files")

        If m_Type = CloseType.CloseOrKeep Or m_Type = CloseType.CloseOrKeepNotCancelable Then
            rbCloseFiles.Text = LOCAL.Text("FILECLOSE_RB_CLOSEFILES", "Close all launched files")
            rbLeaveFiles.Text = LOCAL.Text("FILECLOSE_RB_LEAVEFILES", "Leave files open")
            btnCloseFiles.ButtonText = LOCAL.Text("FILECLOSE_BTN_APPLY", "Apply")
        End If
    End Sub
    ''' <summary>
    ''' Deleting and saving exclude each other; unchecking either leaves the other alone, so both
    ''' may be unchecked.
    ''' </summary>
    Private Sub chkDeleteFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDeleteFile.CheckedChanged
        If chkDeleteFile.Checked Then
            chkAllowSave.Checked = False
        End If
    End Sub

    Private Sub chkAllowSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowSave.CheckedChanged
        If chkAllowSave.Checked Then
            chkDeleteFile.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The result properties are only filled here, so they stay False after Cancel or closing the
    ''' window.
    ''' </summary>
    Private Sub btnCloseFiles_ButtonMouseClick(ByVal sender As Object) Handles btnCloseFiles.ButtonMouseClick
        m_bDeleteFiles = chkDeleteFile.Checked
        m_bAllowSave = chkAllowSave.Checked
        m_bLeaveFilesOpen = rbLeaveFiles.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaving files open disables the save/delete choices, but their checked states are still
    ''' copied on Apply.
    ''' </summary>
    Private Sub TypeRb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLeaveFiles.CheckedChanged, rbCloseFiles.CheckedChanged
        gbChoises.Enabled = rbCloseFiles.Checked
    End Sub
End Class
