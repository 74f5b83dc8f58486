Imports System.ComponentModel

''' <summary>
''' The session files window's start, layout, keys and close: the session tabs and one file list
''' per session above the splitter, the toolbar and the tutor's files below it.
''' </summary>
Partial Public Class frmSessionFiles

    Private Const TAB_HEIGHT As Integer = 22
    Private Const TOOLBAR_GAP As Integer = 4

    ''' <summary>
    ''' Builds the session tabs and file lists, the toolbar and the tutor's file list; the
    ''' controller then shows the target session with UpdateTarget.
    ''' </summary>
    Private Sub frmSessionFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        m_iFileLaunchMode = APPMODEL.FileLaunchMode
        ' The lists tell file items from folder items by the type of these two.
        m_oFile = New IO.FileInfo(Application.ExecutablePath)
        m_oDir = New IO.DirectoryInfo(Application.StartupPath)

        SetupFileList(lstTutorFiles, TUTOR_ID.ToString)
        lstTutorFiles.Dock = DockStyle.Fill
        pnlTutorFiles.Controls.Add(lstTutorFiles)
        m_colFileLists.Add(TUTOR_ID.ToString, lstTutorFiles)

        SetupTab(btnAll, MYWORKSTATION.ID.ToString, False)
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            Dim btnTab As New CmdButton.CmdButton
            SetupTab(btnTab, oSes.ID.ToString, True)
            btnTab.ButtonText = oSes.Label

            Dim lst As New ListView
            SetupFileList(lst, oSes.ID.ToString)
            AddHandler lst.DoubleClick, AddressOf ListView_DoubleClick
            AddHandler lst.DragEnter, AddressOf ListView_DragEnter
            AddHandler lst.DragDrop, AddressOf ListView_DragDrop
            AddHandler lst.ItemDrag, AddressOf ListView_ItemDrag
            AddHandler lst.GotFocus, AddressOf ListView_GotFocus
            AddHandler lst.SelectedIndexChanged, AddressOf ListView_SelectedIndexChanged
            AddHandler lst.MouseUp, AddressOf ListView_MouseUp
            AddHandler lst.ColumnClick, AddressOf ListView_ColumnClick
            AddHandler lst.KeyDown, AddressOf ListView_KeyDown
            pnlSesFiles.Controls.Add(lst)
            m_colFileLists.Add(oSes.ID.ToString, lst)
        Next
        SetupTab(btnAnywhere, "ONLINE", False)

        For Each btn As CmdButton.CmdButton In ToolbarButtons()
            btn.ButtonImageList = BRAND.ilstButton30_20
            btn.ButtonIconList = BRAND.ilstButtonIcons
            btn.Visible = False
            pnlCommonControls.Controls.Add(btn)
            ' The toolbar closes up around the buttons that ShowControls hides.
            AddHandler btn.VisibleChanged, AddressOf ToolbarButton_VisibleChanged
        Next
        For Each btn As CmdButton.CmdButton In {btnCopytoSes, btnCopytoTutor}
            btn.ButtonImageList = BRAND.ilstButton75_20
            btn.ButtonIconList = BRAND.ilstButtonIcons
            btn.Visible = False
            pnlTutorControls.Controls.Add(btn)
        Next
        ' The settings button opens its menu while pressed down.
        btnMenu.ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Menu
        btnClose.ButtonImageList = BRAND.ilstButton75_20
        btnClose.Visible = False
        pnlBottom.Controls.Add(btnClose)
        pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
        lblStatus.Text = ""

        lblSplitter.AutoSize = False
        lblSplitter.Cursor = Cursors.HSplit
        lblSplitter.BackColor = BRAND.THISBRAND_LINECOLOR
        pnlSesFiles.Height = Math.Max(80, m_iSesFilesHeight)

        CultureChanged()
        ResizePanels()
        m_bFormLoaded = True
    End Sub

    Private Function ToolbarButtons() As CmdButton.CmdButton()
        Return New CmdButton.CmdButton() {btnAddFile, btnRemoveFile, btnLaunch, btnCopyLaunch, btnLaunchFrom,
                                          btnPreview, btnCloseFile, btnCloseAllFiles, btnCreateDir, btnDirUp, btnHandout, btnMenu}
    End Function

    Private Sub SetupTab(ByVal btnTab As CmdButton.CmdButton, ByVal sTag As String, ByVal bAddHandler As Boolean)
        btnTab.Tag = sTag
        btnTab.ButtonImageList = BRAND.ilstTabButton
        btnTab.Visible = False
        If bAddHandler Then AddHandler btnTab.ButtonMouseClick, AddressOf TabClicked
        Me.Controls.Add(btnTab)
        m_colButtons.Add(sTag, btnTab)
    End Sub

    ''' <summary>
    ''' A file list: name, size, type, modification time and the sessions it is launched to. Its
    ''' names are edited only while a new folder is named (StartListItemEdit).
    ''' </summary>
    Private Shared Sub SetupFileList(ByVal lst As ListView, ByVal sTag As String)
        lst.Tag = sTag
        lst.View = View.Details
        lst.FullRowSelect = True
        lst.HideSelection = False
        lst.AllowDrop = True
        lst.Visible = False
        If lst.Columns.Count = 0 Then
            lst.Columns.Add(LOCAL.Text("SESFILES_COL_NAME", "Name"), 200)
            lst.Columns.Add(LOCAL.Text("SESFILES_COL_SIZE", "Size"), 70, HorizontalAlignment.Right)
            lst.Columns.Add(LOCAL.Text("SESFILES_COL_TYPE", "Type"), 100)
            lst.Columns.Add(LOCAL.Text("SESFILES_COL_DATE", "Modified"), 130)
            lst.Columns.Add(LOCAL.Text("SESFILES_COL_LAUNCHED", "Launched"), 100)
        End If
    End Sub

    ''' <summary>
    ''' Lays the window out from the top: toolbar, session tabs and the All tab, session files,
    ''' splitter, the copy buttons with the tutor files' caption, tutor files down to the status
    ''' bar. The session files keep the height the splitter gave them.
    ''' </summary>
    Private Sub ResizePanels()
        Dim iWidth As Integer = Math.Max(100, Me.ClientSize.Width - 2 * xoffset)
        pnlCommonControls.SetBounds(xoffset, yoffset, iWidth, 36)
        LayoutToolbar()

        Dim x As Integer = xoffset
        Dim y As Integer = pnlCommonControls.Bottom + TOOLBAR_GAP
        Dim lstTabs As New List(Of CmdButton.CmdButton)
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            lstTabs.Add(DirectCast(m_colButtons(oSes.ID.ToString), CmdButton.CmdButton))
        Next
        lstTabs.Add(btnAnywhere)
        lstTabs.Add(btnAll)
        For Each btnTab As CmdButton.CmdButton In lstTabs
            btnTab.Location = New Point(x, y)
            x += btnTab.Width + 2
        Next
        lblSessionfiles.Location = New Point(btnAll.Right + 20, y + 4)

        pnlSesFiles.Location = New Point(xoffset, y + TAB_HEIGHT)
        pnlSesFiles.Width = iWidth
        m_iSesFilesHeight = pnlSesFiles.Height

        lblSplitter.SetBounds(xoffset, pnlSesFiles.Bottom, iWidth, 6)

        pnlTutorControls.SetBounds(xoffset, lblSplitter.Bottom, iWidth, 28)
        btnCopytoSes.Location = New Point(0, TOOLBAR_GAP)
        btnCopytoTutor.Location = New Point(btnCopytoSes.Right + TOOLBAR_GAP, TOOLBAR_GAP)
        lblTutorfiles.Location = New Point(btnCopytoTutor.Right + 20, TOOLBAR_GAP + 2)
        pnlTutorFiles.SetBounds(xoffset, pnlTutorControls.Bottom, iWidth, Math.Max(40, pnlBottom.Top - pnlTutorControls.Bottom - yoffset))
        btnClose.Location = New Point(xoffset, (pnlBottom.Height - btnClose.Height) \ 2)
        pnlWait.Location = New Point((Me.ClientSize.Width - pnlWait.Width) \ 2, (Me.ClientSize.Height - pnlWait.Height) \ 2)

        UpdateFileListSizes(m_sSelectedSesFilelistID)
    End Sub

    ''' <summary>
    ''' The toolbar's shown buttons side by side, the settings menu button at its right end.
    ''' </summary>
    Private Sub LayoutToolbar()
        Dim x As Integer = 0
        For Each btn As CmdButton.CmdButton In ToolbarButtons()
            btn.Location = New Point(x, TOOLBAR_GAP)
            If btn.Visible Then x += btn.Width + TOOLBAR_GAP
        Next
        btnMenu.Left = pnlCommonControls.Width - btnMenu.Width
    End Sub

    Private Sub ToolbarButton_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_bFormLoaded Then LayoutToolbar()
    End Sub

    Private Sub frmSessionFiles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If m_bFormLoaded AndAlso Me.WindowState <> FormWindowState.Minimized Then ResizePanels()
    End Sub

    ''' <summary>
    ''' The window's own keys: F5 refreshes every list and Escape closes the window.
    ''' </summary>
    Private Sub frmSessionFiles_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        m_oKeyCode = e.KeyCode
        Select Case e.KeyCode
            Case Keys.F5
                RefreshLists()
                e.Handled = True
            Case Keys.Escape
                If Not m_bRenaming Then
                    Me.Close()
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub frmSessionFiles_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        m_oKeyCode = Keys.None
    End Sub

    ''' <summary>
    ''' Files still being copied are left to finish unless the tutor chooses to close anyway.
    ''' </summary>
    Private Sub frmSessionFiles_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        If m_colCopyingFiles.Count > 0 AndAlso Not APPMODEL.ApplicationShuttingDown Then
            If MessageBox.Show(LOCAL.Text("SESFILES_DLG_COPYING_CLOSE", "Files are still being copied. Close anyway?"), BRAND.THISAPPLICATION_NAME,
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, LOCAL.MessageBoxOption) <> DialogResult.Yes Then
                e.Cancel = True
                Return
            End If
        End If
        m_bClosing = True
    End Sub

    ''' <summary>
    ''' The folder watchers stop with the window, and the model no longer has a session files
    ''' target, so the next one opens the window again.
    ''' </summary>
    Private Sub frmSessionFiles_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        RemoveAllFileWatchers()
        If threadCopyFile IsNot Nothing AndAlso threadCopyFile.IsAlive Then threadCopyFile.Abort()
        Model.SessionFilesTarget = Nothing
    End Sub

End Class
