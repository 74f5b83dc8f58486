Partial Class frmStudSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblInfoText = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.tabSettings = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblTargetStuds = New System.Windows.Forms.Label()
        Me.btnSoundSetCopy = New System.Windows.Forms.Button()
        Me.lblSoundSetSelectedWS = New System.Windows.Forms.Label()
        Me.lnkSelectWS = New System.Windows.Forms.LinkLabel()
        Me.lblSoundSetInfo = New System.Windows.Forms.Label()
        Me.lblSoundSetTitle = New System.Windows.Forms.Label()
        Me.lstSoundSetStuds = New System.Windows.Forms.ListView()
        Me.colPCName = New System.Windows.Forms.ColumnHeader()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colStatus = New System.Windows.Forms.ColumnHeader()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.gbTempOptions = New System.Windows.Forms.GroupBox()
        Me.chkRemoveLogfiles = New System.Windows.Forms.CheckBox()
        Me.btnRemoveTempFiles = New System.Windows.Forms.Button()
        Me.lblTempFilesInfo = New System.Windows.Forms.Label()
        Me.lblTempFilesTitle = New System.Windows.Forms.Label()
        Me.lstTempFilesStuds = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lnkOpenLogfolder = New System.Windows.Forms.LinkLabel()
        Me.btnCollectLogs = New System.Windows.Forms.Button()
        Me.gbTutorOptions = New System.Windows.Forms.GroupBox()
        Me.chkCollectServer = New System.Windows.Forms.CheckBox()
        Me.chkCollectTutorLog = New System.Windows.Forms.CheckBox()
        Me.lblLogfilesInfo = New System.Windows.Forms.Label()
        Me.lblLogfilesTitle = New System.Windows.Forms.Label()
        Me.lstLogfilesStuds = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.tmrDelay = New System.Windows.Forms.Timer(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.gbTempOptions.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.gbTutorOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 557)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(905, 45)
        Me.pnlBottom.TabIndex = 9
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnClose.Location = New System.Drawing.Point(802, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 24)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblInfoText)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(905, 92)
        Me.pnlTop.TabIndex = 11
        '
        'lblInfoText
        '
        Me.lblInfoText.AutoSize = True
        Me.lblInfoText.Location = New System.Drawing.Point(37, 49)
        Me.lblInfoText.Name = "lblInfoText"
        Me.lblInfoText.Size = New System.Drawing.Size(56, 13)
        Me.lblInfoText.TabIndex = 13
        Me.lblInfoText.Text = "lblInfoText"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(21, 19)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(51, 15)
        Me.lblTitle.TabIndex = 12
        Me.lblTitle.Text = "lblTitle"
        '
        'tabSettings
        '
        Me.tabSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSettings.Controls.Add(Me.TabPage1)
        Me.tabSettings.Controls.Add(Me.TabPage2)
        Me.tabSettings.Controls.Add(Me.TabPage3)
        Me.tabSettings.Location = New System.Drawing.Point(12, 111)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(881, 440)
        Me.tabSettings.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblTargetStuds)
        Me.TabPage1.Controls.Add(Me.btnSoundSetCopy)
        Me.TabPage1.Controls.Add(Me.lblSoundSetSelectedWS)
        Me.TabPage1.Controls.Add(Me.lnkSelectWS)
        Me.TabPage1.Controls.Add(Me.lblSoundSetInfo)
        Me.TabPage1.Controls.Add(Me.lblSoundSetTitle)
        Me.TabPage1.Controls.Add(Me.lstSoundSetStuds)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(873, 414)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Sound setting"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblTargetStuds
        '
        Me.lblTargetStuds.AutoSize = True
        Me.lblTargetStuds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetStuds.Location = New System.Drawing.Point(6, 21)
        Me.lblTargetStuds.Name = "lblTargetStuds"
        Me.lblTargetStuds.Size = New System.Drawing.Size(89, 13)
        Me.lblTargetStuds.TabIndex = 7
        Me.lblTargetStuds.Text = "lblTargetStuds"
        '
        'btnSoundSetCopy
        '
        Me.btnSoundSetCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSoundSetCopy.Location = New System.Drawing.Point(533, 307)
        Me.btnSoundSetCopy.Name = "btnSoundSetCopy"
        Me.btnSoundSetCopy.Size = New System.Drawing.Size(191, 24)
        Me.btnSoundSetCopy.TabIndex = 6
        Me.btnSoundSetCopy.Text = "btnSoundSetCopy"
        Me.btnSoundSetCopy.UseVisualStyleBackColor = True
        '
        'lblSoundSetSelectedWS
        '
        Me.lblSoundSetSelectedWS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSoundSetSelectedWS.BackColor = System.Drawing.Color.White
        Me.lblSoundSetSelectedWS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSoundSetSelectedWS.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblSoundSetSelectedWS.Location = New System.Drawing.Point(533, 247)
        Me.lblSoundSetSelectedWS.Name = "lblSoundSetSelectedWS"
        Me.lblSoundSetSelectedWS.Size = New System.Drawing.Size(300, 15)
        Me.lblSoundSetSelectedWS.TabIndex = 5
        Me.lblSoundSetSelectedWS.Text = "lblSoundSetSelectedWS"
        '
        'lnkSelectWS
        '
        Me.lnkSelectWS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkSelectWS.AutoSize = True
        Me.lnkSelectWS.Location = New System.Drawing.Point(530, 209)
        Me.lnkSelectWS.Name = "lnkSelectWS"
        Me.lnkSelectWS.Size = New System.Drawing.Size(69, 13)
        Me.lnkSelectWS.TabIndex = 4
        Me.lnkSelectWS.TabStop = True
        Me.lnkSelectWS.Text = "lnkSelectWS"
        '
        'lblSoundSetInfo
        '
        Me.lblSoundSetInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSoundSetInfo.Location = New System.Drawing.Point(525, 73)
        Me.lblSoundSetInfo.Name = "lblSoundSetInfo"
        Me.lblSoundSetInfo.Size = New System.Drawing.Size(318, 126)
        Me.lblSoundSetInfo.TabIndex = 3
        Me.lblSoundSetInfo.Text = "lblSoundSetInfo"
        '
        'lblSoundSetTitle
        '
        Me.lblSoundSetTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSoundSetTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSoundSetTitle.Location = New System.Drawing.Point(512, 24)
        Me.lblSoundSetTitle.Name = "lblSoundSetTitle"
        Me.lblSoundSetTitle.Size = New System.Drawing.Size(350, 40)
        Me.lblSoundSetTitle.TabIndex = 2
        Me.lblSoundSetTitle.Text = "lblSoundSetTitle"
        Me.lblSoundSetTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstSoundSetStuds
        '
        Me.lstSoundSetStuds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstSoundSetStuds.CheckBoxes = True
        Me.lstSoundSetStuds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPCName, Me.colName, Me.colStatus})
        Me.lstSoundSetStuds.FullRowSelect = True
        Me.lstSoundSetStuds.HideSelection = False
        Me.lstSoundSetStuds.Location = New System.Drawing.Point(6, 37)
        Me.lstSoundSetStuds.Name = "lstSoundSetStuds"
        Me.lstSoundSetStuds.Size = New System.Drawing.Size(493, 371)
        Me.lstSoundSetStuds.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lstSoundSetStuds.TabIndex = 1
        Me.lstSoundSetStuds.UseCompatibleStateImageBehavior = False
        Me.lstSoundSetStuds.View = System.Windows.Forms.View.Details
        '
        'colPCName
        '
        Me.colPCName.Text = "PC Name"
        Me.colPCName.Width = 130
        '
        'colName
        '
        Me.colName.Text = "User name"
        Me.colName.Width = 140
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 169
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.gbTempOptions)
        Me.TabPage2.Controls.Add(Me.btnRemoveTempFiles)
        Me.TabPage2.Controls.Add(Me.lblTempFilesInfo)
        Me.TabPage2.Controls.Add(Me.lblTempFilesTitle)
        Me.TabPage2.Controls.Add(Me.lstTempFilesStuds)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(873, 414)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Temporary files"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'gbTempOptions
        '
        Me.gbTempOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbTempOptions.Controls.Add(Me.chkRemoveLogfiles)
        Me.gbTempOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTempOptions.Location = New System.Drawing.Point(523, 196)
        Me.gbTempOptions.Name = "gbTempOptions"
        Me.gbTempOptions.Size = New System.Drawing.Size(334, 51)
        Me.gbTempOptions.TabIndex = 10
        Me.gbTempOptions.TabStop = False
        Me.gbTempOptions.Text = "gbTempOptions"
        '
        'chkRemoveLogfiles
        '
        Me.chkRemoveLogfiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRemoveLogfiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemoveLogfiles.Location = New System.Drawing.Point(12, 22)
        Me.chkRemoveLogfiles.Name = "chkRemoveLogfiles"
        Me.chkRemoveLogfiles.Size = New System.Drawing.Size(120, 17)
        Me.chkRemoveLogfiles.TabIndex = 9
        Me.chkRemoveLogfiles.Text = "chkRemoveLogfiles"
        Me.chkRemoveLogfiles.UseVisualStyleBackColor = True
        '
        'btnRemoveTempFiles
        '
        Me.btnRemoveTempFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveTempFiles.Location = New System.Drawing.Point(523, 342)
        Me.btnRemoveTempFiles.Name = "btnRemoveTempFiles"
        Me.btnRemoveTempFiles.Size = New System.Drawing.Size(191, 24)
        Me.btnRemoveTempFiles.TabIndex = 7
        Me.btnRemoveTempFiles.Text = "btnRemoveTempFiles"
        Me.btnRemoveTempFiles.UseVisualStyleBackColor = True
        '
        'lblTempFilesInfo
        '
        Me.lblTempFilesInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTempFilesInfo.Location = New System.Drawing.Point(520, 67)
        Me.lblTempFilesInfo.Name = "lblTempFilesInfo"
        Me.lblTempFilesInfo.Size = New System.Drawing.Size(318, 126)
        Me.lblTempFilesInfo.TabIndex = 5
        Me.lblTempFilesInfo.Text = "lblTempFilesInfo"
        '
        'lblTempFilesTitle
        '
        Me.lblTempFilesTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTempFilesTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempFilesTitle.Location = New System.Drawing.Point(507, 18)
        Me.lblTempFilesTitle.Name = "lblTempFilesTitle"
        Me.lblTempFilesTitle.Size = New System.Drawing.Size(350, 40)
        Me.lblTempFilesTitle.TabIndex = 4
        Me.lblTempFilesTitle.Text = "lblTempFilesTitle"
        Me.lblTempFilesTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstTempFilesStuds
        '
        Me.lstTempFilesStuds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTempFilesStuds.CheckBoxes = True
        Me.lstTempFilesStuds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lstTempFilesStuds.FullRowSelect = True
        Me.lstTempFilesStuds.HideSelection = False
        Me.lstTempFilesStuds.Location = New System.Drawing.Point(8, 37)
        Me.lstTempFilesStuds.Name = "lstTempFilesStuds"
        Me.lstTempFilesStuds.Size = New System.Drawing.Size(493, 371)
        Me.lstTempFilesStuds.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lstTempFilesStuds.TabIndex = 2
        Me.lstTempFilesStuds.UseCompatibleStateImageBehavior = False
        Me.lstTempFilesStuds.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "PC Name"
        Me.ColumnHeader1.Width = 130
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "User name"
        Me.ColumnHeader2.Width = 140
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Status"
        Me.ColumnHeader3.Width = 169
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lnkOpenLogfolder)
        Me.TabPage3.Controls.Add(Me.btnCollectLogs)
        Me.TabPage3.Controls.Add(Me.gbTutorOptions)
        Me.TabPage3.Controls.Add(Me.lblLogfilesInfo)
        Me.TabPage3.Controls.Add(Me.lblLogfilesTitle)
        Me.TabPage3.Controls.Add(Me.lstLogfilesStuds)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(873, 414)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Log files"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lnkOpenLogfolder
        '
        Me.lnkOpenLogfolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkOpenLogfolder.AutoSize = True
        Me.lnkOpenLogfolder.Enabled = False
        Me.lnkOpenLogfolder.LinkColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lnkOpenLogfolder.Location = New System.Drawing.Point(757, 388)
        Me.lnkOpenLogfolder.Name = "lnkOpenLogfolder"
        Me.lnkOpenLogfolder.Size = New System.Drawing.Size(91, 13)
        Me.lnkOpenLogfolder.TabIndex = 14
        Me.lnkOpenLogfolder.TabStop = True
        Me.lnkOpenLogfolder.Text = "lnkOpenLogfolder"
        '
        'btnCollectLogs
        '
        Me.btnCollectLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCollectLogs.Location = New System.Drawing.Point(530, 351)
        Me.btnCollectLogs.Name = "btnCollectLogs"
        Me.btnCollectLogs.Size = New System.Drawing.Size(191, 24)
        Me.btnCollectLogs.TabIndex = 13
        Me.btnCollectLogs.Text = "btnCollectLogs"
        Me.btnCollectLogs.UseVisualStyleBackColor = True
        '
        'gbTutorOptions
        '
        Me.gbTutorOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbTutorOptions.Controls.Add(Me.chkCollectServer)
        Me.gbTutorOptions.Controls.Add(Me.chkCollectTutorLog)
        Me.gbTutorOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTutorOptions.Location = New System.Drawing.Point(530, 263)
        Me.gbTutorOptions.Name = "gbTutorOptions"
        Me.gbTutorOptions.Size = New System.Drawing.Size(318, 52)
        Me.gbTutorOptions.TabIndex = 12
        Me.gbTutorOptions.TabStop = False
        Me.gbTutorOptions.Text = "gbTutorOptions"
        '
        'chkCollectServer
        '
        Me.chkCollectServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCollectServer.Location = New System.Drawing.Point(12, 43)
        Me.chkCollectServer.Name = "chkCollectServer"
        Me.chkCollectServer.Size = New System.Drawing.Size(303, 17)
        Me.chkCollectServer.TabIndex = 3
        Me.chkCollectServer.Text = "chkCollectServer"
        Me.chkCollectServer.UseVisualStyleBackColor = True
        Me.chkCollectServer.Visible = False
        '
        'chkCollectTutorLog
        '
        Me.chkCollectTutorLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCollectTutorLog.Location = New System.Drawing.Point(12, 20)
        Me.chkCollectTutorLog.Name = "chkCollectTutorLog"
        Me.chkCollectTutorLog.Size = New System.Drawing.Size(302, 17)
        Me.chkCollectTutorLog.TabIndex = 1
        Me.chkCollectTutorLog.Text = "chkCollectTutorLog"
        Me.chkCollectTutorLog.UseVisualStyleBackColor = True
        '
        'lblLogfilesInfo
        '
        Me.lblLogfilesInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLogfilesInfo.Location = New System.Drawing.Point(527, 66)
        Me.lblLogfilesInfo.Name = "lblLogfilesInfo"
        Me.lblLogfilesInfo.Size = New System.Drawing.Size(318, 126)
        Me.lblLogfilesInfo.TabIndex = 10
        Me.lblLogfilesInfo.Text = "lblLogfilesInfo"
        '
        'lblLogfilesTitle
        '
        Me.lblLogfilesTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLogfilesTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogfilesTitle.Location = New System.Drawing.Point(514, 17)
        Me.lblLogfilesTitle.Name = "lblLogfilesTitle"
        Me.lblLogfilesTitle.Size = New System.Drawing.Size(350, 40)
        Me.lblLogfilesTitle.TabIndex = 9
        Me.lblLogfilesTitle.Text = "lblLogfilesTitle"
        Me.lblLogfilesTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstLogfilesStuds
        '
        Me.lstLogfilesStuds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLogfilesStuds.CheckBoxes = True
        Me.lstLogfilesStuds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lstLogfilesStuds.FullRowSelect = True
        Me.lstLogfilesStuds.HideSelection = False
        Me.lstLogfilesStuds.Location = New System.Drawing.Point(8, 30)
        Me.lstLogfilesStuds.Name = "lstLogfilesStuds"
        Me.lstLogfilesStuds.Size = New System.Drawing.Size(493, 371)
        Me.lstLogfilesStuds.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lstLogfilesStuds.TabIndex = 8
        Me.lstLogfilesStuds.UseCompatibleStateImageBehavior = False
        Me.lstLogfilesStuds.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "PC Name"
        Me.ColumnHeader4.Width = 130
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "User name"
        Me.ColumnHeader5.Width = 140
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Status"
        Me.ColumnHeader6.Width = 169
        '
        'tmrDelay
        '
        Me.tmrDelay.Interval = 2000
        '
        'frmStudSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(905, 602)
        Me.Controls.Add(Me.tabSettings)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "frmStudSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmStudSettings"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.tabSettings.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.gbTempOptions.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.gbTutorOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblInfoText As System.Windows.Forms.Label
    Friend WithEvents tabSettings As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lstSoundSetStuds As System.Windows.Forms.ListView
    Friend WithEvents colPCName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblSoundSetTitle As System.Windows.Forms.Label
    Friend WithEvents lblSoundSetInfo As System.Windows.Forms.Label
    Friend WithEvents lnkSelectWS As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSoundSetSelectedWS As System.Windows.Forms.Label
    Friend WithEvents btnSoundSetCopy As System.Windows.Forms.Button
    Friend WithEvents lblTargetStuds As System.Windows.Forms.Label
    Friend WithEvents tmrDelay As System.Windows.Forms.Timer
    Friend WithEvents lstTempFilesStuds As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents lblTempFilesInfo As Label
    Friend WithEvents lblTempFilesTitle As Label
    Friend WithEvents btnRemoveTempFiles As Button
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents lblLogfilesInfo As Label
    Friend WithEvents lblLogfilesTitle As Label
    Friend WithEvents lstLogfilesStuds As ListView
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents gbTutorOptions As GroupBox
    Friend WithEvents chkCollectTutorLog As CheckBox
    Friend WithEvents chkCollectServer As CheckBox
    Friend WithEvents btnCollectLogs As Button
    Friend WithEvents gbTempOptions As GroupBox
    Friend WithEvents chkRemoveLogfiles As CheckBox
    Friend WithEvents lnkOpenLogfolder As LinkLabel
    Friend WithEvents lblTitle As Label
End Class
