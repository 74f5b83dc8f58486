Partial Class frmSessionFiles
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuRefreshLists As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCloseWin As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAddFile As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddToSession As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddToAll As System.Windows.Forms.MenuItem
    Friend WithEvents pnlTutorControls As System.Windows.Forms.Panel
    Friend WithEvents lblSplitter As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lnkCurrentTutorFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmnuHandout As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddToHandouts As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowHandouts As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlSesFiles = New System.Windows.Forms.Panel()
        Me.pnlTutorFiles = New System.Windows.Forms.Panel()
        Me.pnlPlayerGUI = New System.Windows.Forms.Panel()
        Me.lnkClose = New System.Windows.Forms.LinkLabel()
        Me.lblPlayerGUI = New System.Windows.Forms.Label()
        Me.pnlTutorControls = New System.Windows.Forms.Panel()
        Me.lblTutorfiles = New System.Windows.Forms.Label()
        Me.lblSessionfiles = New System.Windows.Forms.Label()
        Me.pnlWait = New System.Windows.Forms.Panel()
        Me.lnkWaitCancel = New System.Windows.Forms.LinkLabel()
        Me.lblWait = New System.Windows.Forms.Label()
        Me.ttip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTutorFilesUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.cmnuFileOperations = New System.Windows.Forms.ContextMenu()
        Me.mnuPreview = New System.Windows.Forms.MenuItem()
        Me.mnuDelete = New System.Windows.Forms.MenuItem()
        Me.mnuCopyTo = New System.Windows.Forms.MenuItem()
        Me.mnuSep1 = New System.Windows.Forms.MenuItem()
        Me.mnuCopyToClipboard = New System.Windows.Forms.MenuItem()
        Me.mnuPasteClipboard = New System.Windows.Forms.MenuItem()
        Me.mnuSep2 = New System.Windows.Forms.MenuItem()
        Me.mnuCreateFolder = New System.Windows.Forms.MenuItem()
        Me.pnlCommonControls = New System.Windows.Forms.Panel()
        Me.cmnuSettings = New System.Windows.Forms.ContextMenu()
        Me.mnuSesFilesFolder = New System.Windows.Forms.MenuItem()
        Me.mnuRefreshLists = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuCloseWin = New System.Windows.Forms.MenuItem()
        Me.cmnuAddFile = New System.Windows.Forms.ContextMenu()
        Me.mnuAddToSession = New System.Windows.Forms.MenuItem()
        Me.mnuAddToAll = New System.Windows.Forms.MenuItem()
        Me.lblSplitter = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lnkCurrentTutorFolder = New System.Windows.Forms.LinkLabel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmnuHandout = New System.Windows.Forms.ContextMenu()
        Me.mnuAddToHandouts = New System.Windows.Forms.MenuItem()
        Me.mnuShowHandouts = New System.Windows.Forms.MenuItem()
        Me.pnlTutorFiles.SuspendLayout()
        Me.pnlPlayerGUI.SuspendLayout()
        Me.pnlTutorControls.SuspendLayout()
        Me.pnlWait.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSesFiles
        '
        Me.pnlSesFiles.Location = New System.Drawing.Point(28, 92)
        Me.pnlSesFiles.Name = "pnlSesFiles"
        Me.pnlSesFiles.Size = New System.Drawing.Size(244, 66)
        Me.pnlSesFiles.TabIndex = 1
        '
        'pnlTutorFiles
        '
        Me.pnlTutorFiles.BackColor = System.Drawing.Color.Transparent
        Me.pnlTutorFiles.Controls.Add(Me.pnlPlayerGUI)
        Me.pnlTutorFiles.Location = New System.Drawing.Point(0, 395)
        Me.pnlTutorFiles.Name = "pnlTutorFiles"
        Me.pnlTutorFiles.Size = New System.Drawing.Size(759, 195)
        '
        'pnlPlayerGUI
        '
        Me.pnlPlayerGUI.Controls.Add(Me.lnkClose)
        Me.pnlPlayerGUI.Controls.Add(Me.lblPlayerGUI)
        Me.pnlPlayerGUI.Location = New System.Drawing.Point(215, 41)
        Me.pnlPlayerGUI.Name = "pnlPlayerGUI"
        Me.pnlPlayerGUI.Size = New System.Drawing.Size(328, 118)
        Me.pnlPlayerGUI.TabIndex = 6
        Me.pnlPlayerGUI.Visible = False
        '
        'lnkClose
        '
        Me.lnkClose.AutoSize = True
        Me.lnkClose.LinkColor = System.Drawing.Color.White
        Me.lnkClose.Location = New System.Drawing.Point(135, 51)
        Me.lnkClose.Name = "lnkClose"
        Me.lnkClose.Size = New System.Drawing.Size(47, 13)
        Me.lnkClose.TabIndex = 2
        Me.lnkClose.TabStop = True
        Me.lnkClose.Text = "lnkClose"
        '
        'lblPlayerGUI
        '
        Me.lblPlayerGUI.BackColor = System.Drawing.Color.Transparent
        Me.lblPlayerGUI.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPlayerGUI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPlayerGUI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlayerGUI.ForeColor = System.Drawing.Color.White
        Me.lblPlayerGUI.Location = New System.Drawing.Point(0, 0)
        Me.lblPlayerGUI.Name = "lblPlayerGUI"
        Me.lblPlayerGUI.Size = New System.Drawing.Size(328, 118)
        Me.lblPlayerGUI.TabIndex = 0
        Me.lblPlayerGUI.Text = "lblPlayerGUI"
        Me.lblPlayerGUI.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlTutorControls
        '
        Me.pnlTutorControls.BackColor = System.Drawing.Color.Transparent
        Me.pnlTutorControls.Controls.Add(Me.lblTutorfiles)
        Me.pnlTutorControls.Location = New System.Drawing.Point(0, 360)
        Me.pnlTutorControls.Name = "pnlTutorControls"
        Me.pnlTutorControls.Size = New System.Drawing.Size(759, 35)
        Me.pnlTutorControls.TabIndex = 3
        '
        'lblTutorfiles
        '
        Me.lblTutorfiles.AutoSize = True
        Me.lblTutorfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorfiles.Location = New System.Drawing.Point(68, 10)
        Me.lblTutorfiles.Name = "lblTutorfiles"
        Me.lblTutorfiles.Size = New System.Drawing.Size(83, 15)
        Me.lblTutorfiles.TabIndex = 2
        Me.lblTutorfiles.Text = "lblTutorfiles"
        '
        'lblSessionfiles
        '
        Me.lblSessionfiles.AutoSize = True
        Me.lblSessionfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSessionfiles.Location = New System.Drawing.Point(308, 94)
        Me.lblSessionfiles.Name = "lblSessionfiles"
        Me.lblSessionfiles.Size = New System.Drawing.Size(101, 15)
        Me.lblSessionfiles.TabIndex = 4
        Me.lblSessionfiles.Text = "lblSessionfiles"
        '
        'pnlWait
        '
        Me.pnlWait.Controls.Add(Me.lnkWaitCancel)
        Me.pnlWait.Controls.Add(Me.lblWait)
        Me.pnlWait.Location = New System.Drawing.Point(254, 212)
        Me.pnlWait.Name = "pnlWait"
        Me.pnlWait.Size = New System.Drawing.Size(328, 118)
        Me.pnlWait.TabIndex = 5
        Me.pnlWait.Visible = False
        '
        'lnkWaitCancel
        '
        Me.lnkWaitCancel.AutoSize = True
        Me.lnkWaitCancel.LinkColor = System.Drawing.Color.White
        Me.lnkWaitCancel.Location = New System.Drawing.Point(40, 86)
        Me.lnkWaitCancel.Name = "lnkWaitCancel"
        Me.lnkWaitCancel.Size = New System.Drawing.Size(76, 13)
        Me.lnkWaitCancel.TabIndex = 1
        Me.lnkWaitCancel.TabStop = True
        Me.lnkWaitCancel.Text = "lnkWaitCancel"
        '
        'lblWait
        '
        Me.lblWait.BackColor = System.Drawing.Color.Transparent
        Me.lblWait.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWait.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.Color.White
        Me.lblWait.Location = New System.Drawing.Point(0, 0)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(328, 118)
        Me.lblWait.TabIndex = 0
        Me.lblWait.Text = "lblWait"
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'tmrTutorFilesUpdate
        '
        Me.tmrTutorFilesUpdate.Interval = 1000
        '
        'cmnuFileOperations
        '
        Me.cmnuFileOperations.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPreview, Me.mnuDelete, Me.mnuCopyTo, Me.mnuSep1, Me.mnuCopyToClipboard, Me.mnuPasteClipboard, Me.mnuSep2, Me.mnuCreateFolder})
        '
        'mnuPreview
        '
        Me.mnuPreview.Enabled = False
        Me.mnuPreview.Index = 0
        Me.mnuPreview.Text = "Preview"
        '
        'mnuDelete
        '
        Me.mnuDelete.Enabled = False
        Me.mnuDelete.Index = 1
        Me.mnuDelete.Text = "Delete"
        '
        'mnuCopyTo
        '
        Me.mnuCopyTo.Enabled = False
        Me.mnuCopyTo.Index = 2
        Me.mnuCopyTo.Text = "Copy to..."
        '
        'mnuSep1
        '
        Me.mnuSep1.Index = 3
        Me.mnuSep1.Text = "-"
        '
        'mnuCopyToClipboard
        '
        Me.mnuCopyToClipboard.Enabled = False
        Me.mnuCopyToClipboard.Index = 4
        Me.mnuCopyToClipboard.Text = "Copy"
        '
        'mnuPasteClipboard
        '
        Me.mnuPasteClipboard.Enabled = False
        Me.mnuPasteClipboard.Index = 5
        Me.mnuPasteClipboard.Text = "Paste"
        Me.mnuCopyToClipboard.Text = "Copy"
        '
        'mnuSep2
        '
        Me.mnuSep2.Index = 6
        Me.mnuSep2.Text = "-"
        Me.mnuSep2.Visible = False
        '
        'mnuCreateFolder
        '
        Me.mnuCreateFolder.Enabled = False
        Me.mnuCreateFolder.Index = 7
        Me.mnuCreateFolder.Text = "Create folder"
        Me.mnuCreateFolder.Visible = False
        '
        'pnlCommonControls
        '
        Me.pnlCommonControls.BackColor = System.Drawing.Color.Transparent
        Me.pnlCommonControls.Location = New System.Drawing.Point(8, 8)
        Me.pnlCommonControls.Name = "pnlCommonControls"
        Me.pnlCommonControls.Size = New System.Drawing.Size(732, 36)
        Me.pnlCommonControls.TabIndex = 6
        '
        'cmnuSettings
        '
        Me.cmnuSettings.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSesFilesFolder, Me.mnuRefreshLists, Me.MenuItem3, Me.mnuCloseWin})
        '
        'mnuSesFilesFolder
        '
        Me.mnuSesFilesFolder.Index = 0
        Me.mnuSesFilesFolder.Text = "Change session files location..."
        '
        'mnuRefreshLists
        '
        Me.mnuRefreshLists.Index = 1
        Me.mnuRefreshLists.Text = "Refresh lists"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuCloseWin
        '
        Me.mnuCloseWin.Index = 3
        Me.mnuCloseWin.Text = "Close"
        '
        'cmnuAddFile
        '
        Me.cmnuAddFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddToSession, Me.mnuAddToAll})
        '
        'mnuAddToSession
        '
        Me.mnuAddToSession.Index = 0
        Me.mnuAddToSession.Text = "Add to session..."
        '
        'mnuAddToAll
        '
        Me.mnuAddToAll.Index = 1
        Me.mnuAddToAll.Text = "Add to all sessions..."
        '
        'lblSplitter
        '
        Me.lblSplitter.AutoSize = True
        Me.lblSplitter.BackColor = System.Drawing.Color.Transparent
        Me.lblSplitter.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.lblSplitter.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSplitter.Location = New System.Drawing.Point(606, 286)
        Me.lblSplitter.Name = "lblSplitter"
        Me.lblSplitter.Size = New System.Drawing.Size(85, 24)
        Me.lblSplitter.TabIndex = 9
        Me.lblSplitter.Text = "lblSplitter"
        Me.lblSplitter.Visible = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lnkCurrentTutorFolder)
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 609)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(759, 35)
        Me.pnlBottom.TabIndex = 10
        '
        'lnkCurrentTutorFolder
        '
        Me.lnkCurrentTutorFolder.AutoSize = True
        Me.lnkCurrentTutorFolder.Location = New System.Drawing.Point(576, 4)
        Me.lnkCurrentTutorFolder.Name = "lnkCurrentTutorFolder"
        Me.lnkCurrentTutorFolder.Size = New System.Drawing.Size(109, 13)
        Me.lnkCurrentTutorFolder.TabIndex = 8
        Me.lnkCurrentTutorFolder.TabStop = True
        Me.lnkCurrentTutorFolder.Text = "lnkCurrentTutorFolder"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(124, 4)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "lblStatus"
        '
        'cmnuHandout
        '
        Me.cmnuHandout.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddToHandouts, Me.mnuShowHandouts})
        '
        'mnuAddToHandouts
        '
        Me.mnuAddToHandouts.Index = 0
        Me.mnuAddToHandouts.Text = "Add to Handout files"
        '
        'mnuShowHandouts
        '
        Me.mnuShowHandouts.Index = 1
        Me.mnuShowHandouts.Text = "Show Handout files"
        '
        'frmSessionFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightCyan
        Me.ClientSize = New System.Drawing.Size(759, 644)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lblSplitter)
        Me.Controls.Add(Me.lblSessionfiles)
        Me.Controls.Add(Me.pnlCommonControls)
        Me.Controls.Add(Me.pnlWait)
        Me.Controls.Add(Me.pnlTutorControls)
        Me.Controls.Add(Me.pnlTutorFiles)
        Me.Controls.Add(Me.pnlSesFiles)
        Me.KeyPreview = True
        Me.Name = "frmSessionFiles"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmSessionFiles"
        Me.pnlTutorFiles.ResumeLayout(False)
        Me.pnlPlayerGUI.ResumeLayout(False)
        Me.pnlPlayerGUI.PerformLayout()
        Me.pnlTutorControls.ResumeLayout(False)
        Me.pnlTutorControls.PerformLayout()
        Me.pnlWait.ResumeLayout(False)
        Me.pnlWait.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
