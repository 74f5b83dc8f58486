Partial Class frmLaunchFilePrg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents gbIcons As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents lblWrite As System.Windows.Forms.Label
    Friend WithEvents rbSizeNormal As System.Windows.Forms.RadioButton
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents rbSizeMinimized As System.Windows.Forms.RadioButton
    Friend WithEvents rbSizeMaximized As System.Windows.Forms.RadioButton
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents gbLaunch As System.Windows.Forms.GroupBox
    Friend WithEvents gbClose As System.Windows.Forms.GroupBox
    Friend WithEvents lnkAddShortcut As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSelectInfo As System.Windows.Forms.Label
    Friend WithEvents lstPrograms As System.Windows.Forms.ListView
    Friend WithEvents chkAllowSave As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cMenuLaunch As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuLaunch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents tmrStatusPeriod As System.Windows.Forms.Timer
    Friend WithEvents tmrMenuDelay As System.Windows.Forms.Timer
    Friend WithEvents chkAddPath As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.gbLaunch = New System.Windows.Forms.GroupBox()
        Me.chkAddPath = New System.Windows.Forms.CheckBox()
        Me.lnkAddShortcut = New System.Windows.Forms.LinkLabel()
        Me.gbIcons = New System.Windows.Forms.GroupBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.lblWrite = New System.Windows.Forms.Label()
        Me.rbSizeNormal = New System.Windows.Forms.RadioButton()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.rbSizeMinimized = New System.Windows.Forms.RadioButton()
        Me.rbSizeMaximized = New System.Windows.Forms.RadioButton()
        Me.gbClose = New System.Windows.Forms.GroupBox()
        Me.chkAllowSave = New System.Windows.Forms.CheckBox()
        Me.lstPrograms = New System.Windows.Forms.ListView()
        Me.lblSelectInfo = New System.Windows.Forms.Label()
        Me.lblClose = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cMenuLaunch = New System.Windows.Forms.ContextMenu()
        Me.mnuLaunch = New System.Windows.Forms.MenuItem()
        Me.mnuRemove = New System.Windows.Forms.MenuItem()
        Me.tmrMenuDelay = New System.Windows.Forms.Timer(Me.components)
        Me.tmrStatusPeriod = New System.Windows.Forms.Timer(Me.components)
        Me.gbLaunch.SuspendLayout()
        Me.gbIcons.SuspendLayout()
        Me.gbClose.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(22, 16)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(63, 13)
        Me.lblCaption.TabIndex = 5
        Me.lblCaption.Text = "lblCaption"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'gbLaunch
        '
        Me.gbLaunch.Controls.Add(Me.chkAddPath)
        Me.gbLaunch.Controls.Add(Me.lnkAddShortcut)
        Me.gbLaunch.Controls.Add(Me.gbIcons)
        Me.gbLaunch.Controls.Add(Me.lblWrite)
        Me.gbLaunch.Controls.Add(Me.rbSizeNormal)
        Me.gbLaunch.Controls.Add(Me.txtInput)
        Me.gbLaunch.Controls.Add(Me.rbSizeMinimized)
        Me.gbLaunch.Controls.Add(Me.rbSizeMaximized)
        Me.gbLaunch.Location = New System.Drawing.Point(25, 44)
        Me.gbLaunch.Name = "gbLaunch"
        Me.gbLaunch.Size = New System.Drawing.Size(318, 270)
        Me.gbLaunch.TabIndex = 12
        Me.gbLaunch.TabStop = False
        Me.gbLaunch.Text = "gbLaunch"
        '
        'chkAddPath
        '
        Me.chkAddPath.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAddPath.Location = New System.Drawing.Point(190, 112)
        Me.chkAddPath.Name = "chkAddPath"
        Me.chkAddPath.Size = New System.Drawing.Size(126, 20)
        Me.chkAddPath.TabIndex = 22
        Me.chkAddPath.Text = "chkAddPath"
        Me.chkAddPath.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkAddShortcut
        '
        Me.lnkAddShortcut.AutoSize = True
        Me.lnkAddShortcut.LinkColor = System.Drawing.Color.Black
        Me.lnkAddShortcut.Location = New System.Drawing.Point(22, 132)
        Me.lnkAddShortcut.Name = "lnkAddShortcut"
        Me.lnkAddShortcut.Size = New System.Drawing.Size(80, 13)
        Me.lnkAddShortcut.TabIndex = 21
        Me.lnkAddShortcut.TabStop = True
        Me.lnkAddShortcut.Text = "lnkAddShortcut"
        '
        'gbIcons
        '
        Me.gbIcons.BackColor = System.Drawing.Color.Transparent
        Me.gbIcons.Controls.Add(Me.ListView1)
        Me.gbIcons.ForeColor = System.Drawing.Color.Black
        Me.gbIcons.Location = New System.Drawing.Point(10, 166)
        Me.gbIcons.Name = "gbIcons"
        Me.gbIcons.Size = New System.Drawing.Size(286, 96)
        Me.gbIcons.TabIndex = 20
        Me.gbIcons.TabStop = False
        Me.gbIcons.Text = "gbIcons"
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.BackColor = System.Drawing.SystemColors.Window
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(3, 16)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(280, 77)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 11
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'lblWrite
        '
        Me.lblWrite.AutoSize = True
        Me.lblWrite.BackColor = System.Drawing.Color.Transparent
        Me.lblWrite.Location = New System.Drawing.Point(18, 26)
        Me.lblWrite.Name = "lblWrite"
        Me.lblWrite.Size = New System.Drawing.Size(42, 13)
        Me.lblWrite.TabIndex = 17
        Me.lblWrite.Text = "lblWrite"
        '
        'rbSizeNormal
        '
        Me.rbSizeNormal.BackColor = System.Drawing.Color.Transparent
        Me.rbSizeNormal.Checked = True
        Me.rbSizeNormal.Location = New System.Drawing.Point(14, 68)
        Me.rbSizeNormal.Name = "rbSizeNormal"
        Me.rbSizeNormal.Size = New System.Drawing.Size(96, 20)
        Me.rbSizeNormal.TabIndex = 13
        Me.rbSizeNormal.TabStop = True
        Me.rbSizeNormal.Text = "rbSizeNormal"
        Me.rbSizeNormal.UseVisualStyleBackColor = False
        '
        'txtInput
        '
        Me.txtInput.AllowDrop = True
        Me.txtInput.Location = New System.Drawing.Point(18, 42)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(186, 20)
        Me.txtInput.TabIndex = 12
        Me.txtInput.Text = "txtInput"
        '
        'rbSizeMinimized
        '
        Me.rbSizeMinimized.BackColor = System.Drawing.Color.Transparent
        Me.rbSizeMinimized.Location = New System.Drawing.Point(218, 68)
        Me.rbSizeMinimized.Name = "rbSizeMinimized"
        Me.rbSizeMinimized.Size = New System.Drawing.Size(110, 20)
        Me.rbSizeMinimized.TabIndex = 15
        Me.rbSizeMinimized.Text = "rbSizeMinimized"
        Me.rbSizeMinimized.UseVisualStyleBackColor = False
        '
        'rbSizeMaximized
        '
        Me.rbSizeMaximized.BackColor = System.Drawing.Color.Transparent
        Me.rbSizeMaximized.Location = New System.Drawing.Point(112, 70)
        Me.rbSizeMaximized.Name = "rbSizeMaximized"
        Me.rbSizeMaximized.Size = New System.Drawing.Size(116, 20)
        Me.rbSizeMaximized.TabIndex = 14
        Me.rbSizeMaximized.Text = "rbSizeMaximized"
        Me.rbSizeMaximized.UseVisualStyleBackColor = False
        '
        'gbClose
        '
        Me.gbClose.Controls.Add(Me.chkAllowSave)
        Me.gbClose.Controls.Add(Me.lstPrograms)
        Me.gbClose.Controls.Add(Me.lblSelectInfo)
        Me.gbClose.Location = New System.Drawing.Point(358, 34)
        Me.gbClose.Name = "gbClose"
        Me.gbClose.Size = New System.Drawing.Size(264, 280)
        Me.gbClose.TabIndex = 13
        Me.gbClose.TabStop = False
        Me.gbClose.Text = "gbClose"
        '
        'chkAllowSave
        '
        Me.chkAllowSave.Checked = True
        Me.chkAllowSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowSave.Location = New System.Drawing.Point(20, 186)
        Me.chkAllowSave.Name = "chkAllowSave"
        Me.chkAllowSave.Size = New System.Drawing.Size(214, 30)
        Me.chkAllowSave.TabIndex = 22
        Me.chkAllowSave.Text = "chkAllowSave"
        '
        'lstPrograms
        '
        Me.lstPrograms.AllowDrop = True
        Me.lstPrograms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstPrograms.BackColor = System.Drawing.SystemColors.Window
        Me.lstPrograms.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstPrograms.LargeImageList = Me.ImageList1
        Me.lstPrograms.Location = New System.Drawing.Point(3, 46)
        Me.lstPrograms.Name = "lstPrograms"
        Me.lstPrograms.Size = New System.Drawing.Size(258, 80)
        Me.lstPrograms.SmallImageList = Me.ImageList1
        Me.lstPrograms.TabIndex = 21
        Me.lstPrograms.UseCompatibleStateImageBehavior = False
        '
        'lblSelectInfo
        '
        Me.lblSelectInfo.AutoSize = True
        Me.lblSelectInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectInfo.Location = New System.Drawing.Point(12, 24)
        Me.lblSelectInfo.Name = "lblSelectInfo"
        Me.lblSelectInfo.Size = New System.Drawing.Size(65, 13)
        Me.lblSelectInfo.TabIndex = 18
        Me.lblSelectInfo.Text = "lblSelectInfo"
        '
        'lblClose
        '
        Me.lblClose.AutoSize = True
        Me.lblClose.BackColor = System.Drawing.Color.Transparent
        Me.lblClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClose.Location = New System.Drawing.Point(358, 16)
        Me.lblClose.Name = "lblClose"
        Me.lblClose.Size = New System.Drawing.Size(51, 13)
        Me.lblClose.TabIndex = 14
        Me.lblClose.Text = "lblClose"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(76, 534)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "lblStatus"
        '
        'cMenuLaunch
        '
        Me.cMenuLaunch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLaunch, Me.mnuRemove})
        '
        'mnuLaunch
        '
        Me.mnuLaunch.Index = 0
        Me.mnuLaunch.Text = "mnuLaunch"
        '
        'mnuRemove
        '
        Me.mnuRemove.Index = 1
        Me.mnuRemove.Text = "mnuRemove"
        '
        'tmrMenuDelay
        '
        Me.tmrMenuDelay.Interval = 200
        '
        'frmLaunchFilePrg
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(758, 584)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.lblClose)
        Me.Controls.Add(Me.gbClose)
        Me.Controls.Add(Me.gbLaunch)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLaunchFilePrg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "LaunchFilePrg"
        Me.gbLaunch.ResumeLayout(False)
        Me.gbLaunch.PerformLayout()
        Me.gbIcons.ResumeLayout(False)
        Me.gbClose.ResumeLayout(False)
        Me.gbClose.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
