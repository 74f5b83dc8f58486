Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports Tutor400.modMain

Partial Public Class frmAppView
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAppView))
		Me.cmnuFile = New System.Windows.Forms.ContextMenu
		Me.mnuClassMenu = New System.Windows.Forms.MenuItem
		Me.mnuClassSave = New System.Windows.Forms.MenuItem
		Me.mnuClassSaveAs = New System.Windows.Forms.MenuItem
		Me.mnuClassOpen = New System.Windows.Forms.MenuItem
		Me.mnuLineFile = New System.Windows.Forms.MenuItem
		Me.mnuOpenTutorPlayer = New System.Windows.Forms.MenuItem
		Me.mnuOpenExerciseReport = New System.Windows.Forms.MenuItem
		Me.mnuCreateAttendanceReport = New System.Windows.Forms.MenuItem
		Me.mnuLineFile2 = New System.Windows.Forms.MenuItem
        Me.mnuRestart = New System.Windows.Forms.MenuItem
		Me.mnuSubRestart = New System.Windows.Forms.MenuItem
		Me.mnuRestartAndSelect = New System.Windows.Forms.MenuItem
		Me.mnuExit = New System.Windows.Forms.MenuItem
		Me.tmrAppStart = New System.Windows.Forms.Timer(Me.components)
		Me.lblMainMenuFile = New System.Windows.Forms.Label
		Me.lblMainMenuTools = New System.Windows.Forms.Label
		Me.cmnuTools = New System.Windows.Forms.ContextMenu
		Me.mnuAudiowizard = New System.Windows.Forms.MenuItem
		Me.mnuSoundSet = New System.Windows.Forms.MenuItem
		Me.mnuExamWizard = New System.Windows.Forms.MenuItem
		Me.mnuPreferencies = New System.Windows.Forms.MenuItem
		Me.mnuAskStudNames = New System.Windows.Forms.MenuItem
		Me.mnuAdmin = New System.Windows.Forms.MenuItem
		Me.mnuIconAlignment = New System.Windows.Forms.MenuItem
		Me.mnuIconAdd = New System.Windows.Forms.MenuItem
		Me.mnuCheckStudSW = New System.Windows.Forms.MenuItem
		Me.mnuUpdateStudSW = New System.Windows.Forms.MenuItem
		Me.mnuChangeStudNames = New System.Windows.Forms.MenuItem
		Me.mnuAskFromStudent = New System.Windows.Forms.MenuItem
		Me.mnuAskName = New System.Windows.Forms.MenuItem
		Me.mnuAskPosition = New System.Windows.Forms.MenuItem
		Me.mnuAskNameAndPos = New System.Windows.Forms.MenuItem
		Me.mnuPCName = New System.Windows.Forms.MenuItem
		Me.mnuUserName = New System.Windows.Forms.MenuItem
		Me.mnuIPAddress = New System.Windows.Forms.MenuItem
		Me.mnuLDAPUserName = New System.Windows.Forms.MenuItem
		Me.mnuReadFromClassfile = New System.Windows.Forms.MenuItem
		Me.mnuStudSettings = New System.Windows.Forms.MenuItem
		Me.mnuLine = New System.Windows.Forms.MenuItem
		Me.mnuTutorAdd = New System.Windows.Forms.MenuItem
        Me.mnuRippingTool = New System.Windows.Forms.MenuItem
		Me.lblMainMenuHelp = New System.Windows.Forms.Label
		Me.cmnuHelp = New System.Windows.Forms.ContextMenu
		Me.mnuHelp = New System.Windows.Forms.MenuItem
		Me.mnuLine1 = New System.Windows.Forms.MenuItem
		Me.mnuVideos = New System.Windows.Forms.MenuItem
		Me.mnuInternet = New System.Windows.Forms.MenuItem
		Me.mnuWebSite = New System.Windows.Forms.MenuItem
        Me.mnuUserClub = New System.Windows.Forms.MenuItem
        Me.mnuCheckForUpdates = New System.Windows.Forms.MenuItem
		Me.mnuContactSupport = New System.Windows.Forms.MenuItem
        Me.mnuLine2 = New System.Windows.Forms.MenuItem
		Me.mnuAbout = New System.Windows.Forms.MenuItem
		Me.lblAppStatus = New System.Windows.Forms.Label
		Me.picLogo = New System.Windows.Forms.PictureBox
		Me.picTitleStretch = New System.Windows.Forms.PictureBox
		Me.picBottom = New System.Windows.Forms.PictureBox
		Me.picLeft = New System.Windows.Forms.PictureBox
		Me.picResizeRight = New System.Windows.Forms.PictureBox
		Me.picResizeBottom = New System.Windows.Forms.PictureBox
		Me.picResizeCorner = New System.Windows.Forms.PictureBox
		Me.lblVersionInfo = New System.Windows.Forms.Label
		Me.picAppMinimize = New System.Windows.Forms.PictureBox
		Me.picAppMaximize = New System.Windows.Forms.PictureBox
		Me.picAppClose = New System.Windows.Forms.PictureBox
		Me.cmnuHiddenItems = New System.Windows.Forms.ContextMenu
		Me.mnuOpenLogFile = New System.Windows.Forms.MenuItem
		Me.mnuSystemTest = New System.Windows.Forms.MenuItem
		Me.MenuItem1 = New System.Windows.Forms.MenuItem
		Me.mnuApplyConnectionSettings = New System.Windows.Forms.MenuItem
		Me.mnuDisableAudio = New System.Windows.Forms.MenuItem
		Me.mnuDisableMixer = New System.Windows.Forms.MenuItem
		Me.mnuSendAndRun = New System.Windows.Forms.MenuItem
		Me.MenuItem2 = New System.Windows.Forms.MenuItem
		Me.mnuSTMStatus = New System.Windows.Forms.MenuItem
		Me.mnuTestEnCulture = New System.Windows.Forms.MenuItem
		Me.mnuStreamCD = New System.Windows.Forms.MenuItem
		Me.lblClassInfo = New System.Windows.Forms.Label
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.lblException = New System.Windows.Forms.Label
		Me.lnkCorridor = New System.Windows.Forms.LinkLabel
		Me.lblTextLength = New System.Windows.Forms.Label
		Me.tmrAppStatus = New System.Windows.Forms.Timer(Me.components)
		Me.pnlClassroomBG = New System.Windows.Forms.Panel
		Me.vscrollClassroom = New System.Windows.Forms.VScrollBar
		Me.pnlClassroom = New System.Windows.Forms.Panel
		Me.picMessageInfo = New System.Windows.Forms.PictureBox
		Me.NotifyIconBind = New System.Windows.Forms.NotifyIcon(Me.components)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTitleStretch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picResizeBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picResizeRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picResizeCorner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAppMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAppMaximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAppClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlClassroomBG.SuspendLayout()
        CType(Me.picMessageInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
		'
		'cmnuFile
		'
        Me.cmnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClassMenu, Me.mnuLineFile, Me.mnuOpenTutorPlayer, Me.mnuOpenExerciseReport, Me.mnuCreateAttendanceReport, Me.mnuLineFile2, Me.mnuRestart, Me.mnuExit})
		'
		'mnuClassMenu
		'
        Me.mnuClassMenu.Index = 0
        Me.mnuClassMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClassSave, Me.mnuClassSaveAs, Me.mnuClassOpen})
		Me.mnuClassMenu.Text = "Class file"
		'
		'mnuClassSave
		'
		Me.mnuClassSave.Index = 0
		Me.mnuClassSave.Text = "Save"
		'
		'mnuClassSaveAs
		'
		Me.mnuClassSaveAs.Index = 1
		Me.mnuClassSaveAs.Text = "Save as..."
		Me.mnuClassSaveAs.Visible = False
		'
		'mnuClassOpen
		'
		Me.mnuClassOpen.Enabled = False
		Me.mnuClassOpen.Index = 2
		Me.mnuClassOpen.Text = "Open/Remove..."
		Me.mnuClassOpen.Visible = False
		'
		'mnuLineFile
		'
		Me.mnuLineFile.Index = 1
		Me.mnuLineFile.Text = "-"
		'
		'mnuOpenTutorPlayer
		'
		Me.mnuOpenTutorPlayer.Index = 2
		Me.mnuOpenTutorPlayer.Text = "Open Tutor Player"
		Me.mnuOpenTutorPlayer.Visible = False
		'
		'mnuOpenExerciseReport
		'
		Me.mnuOpenExerciseReport.Index = 3
		Me.mnuOpenExerciseReport.Text = "Open Exercise report..."
		'
		'mnuCreateAttendanceReport
		'
		Me.mnuCreateAttendanceReport.Index = 4
		Me.mnuCreateAttendanceReport.Text = "Create Attendance report"
		'
		'mnuLineFile2
		'
		Me.mnuLineFile2.Index = 5
		Me.mnuLineFile2.Text = "-"
		Me.mnuLineFile2.Visible = False
		'
		'mnuRestart
		'
        Me.mnuRestart.Index = 6
		Me.mnuRestart.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSubRestart, Me.mnuRestartAndSelect})
		Me.mnuRestart.Text = "Restart"
		'
		'mnuSubRestart
		'
		Me.mnuSubRestart.Index = 0
		Me.mnuSubRestart.Text = "Restart"
		'
		'mnuRestartAndSelect
		'
		Me.mnuRestartAndSelect.Index = 1
		Me.mnuRestartAndSelect.Text = "Restart and select Tutor"
		'
		'mnuExit
		'
		Me.mnuExit.Index = 7
		Me.mnuExit.Text = "Exit"
		'
		'lblMainMenuFile
		'
		Me.lblMainMenuFile.AutoSize = True
		Me.lblMainMenuFile.BackColor = System.Drawing.Color.Transparent
		Me.lblMainMenuFile.ContextMenu = Me.cmnuFile
		Me.lblMainMenuFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMainMenuFile.ForeColor = System.Drawing.Color.Black
		Me.lblMainMenuFile.Location = New System.Drawing.Point(203, TITLE_BAR_OVERLAP_HEIGHT)
		Me.lblMainMenuFile.Name = "lblMainMenuFile"
		Me.lblMainMenuFile.Size = New System.Drawing.Size(30, 16)
		Me.lblMainMenuFile.TabIndex = 6
		Me.lblMainMenuFile.Text = "File"
		Me.lblMainMenuFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblMainMenuFile.Visible = False
		'
		'lblMainMenuTools
		'
		Me.lblMainMenuTools.AutoSize = True
		Me.lblMainMenuTools.BackColor = System.Drawing.Color.Transparent
		Me.lblMainMenuTools.ContextMenu = Me.cmnuTools
		Me.lblMainMenuTools.Enabled = False
		Me.lblMainMenuTools.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMainMenuTools.ForeColor = System.Drawing.Color.Black
		Me.lblMainMenuTools.Location = New System.Drawing.Point(251, TITLE_BAR_OVERLAP_HEIGHT)
		Me.lblMainMenuTools.Name = "lblMainMenuTools"
		Me.lblMainMenuTools.Size = New System.Drawing.Size(43, 16)
		Me.lblMainMenuTools.TabIndex = 5
		Me.lblMainMenuTools.Text = "Tools"
		Me.lblMainMenuTools.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblMainMenuTools.Visible = False
		'
		'cmnuTools
		'
        Me.cmnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAudiowizard, Me.mnuSoundSet, Me.mnuExamWizard, Me.mnuPreferencies, Me.mnuAskStudNames, Me.mnuAdmin, Me.mnuRippingTool})
		'
		'mnuAudiowizard
		'
		Me.mnuAudiowizard.Index = 0
		Me.mnuAudiowizard.Text = "Audio Tuning Wizard..."
		'
		'mnuSoundSet
		'
		Me.mnuSoundSet.Index = 1
		Me.mnuSoundSet.Tag = ""
		Me.mnuSoundSet.Text = "Sound settings..."
		'
		'mnuExamWizard
		'
		Me.mnuExamWizard.Enabled = False
		Me.mnuExamWizard.Index = 2
		Me.mnuExamWizard.Text = "PRIDELIO Exam Wizard..."
		Me.mnuExamWizard.Visible = False
		'
		'mnuPreferencies
		'
		Me.mnuPreferencies.Index = 3
		Me.mnuPreferencies.Text = "Preferences..."
		'
		'mnuAskStudNames
		'
		Me.mnuAskStudNames.Index = 4
		Me.mnuAskStudNames.Text = "Ask student names"
		'
		'mnuAdmin
		'
		Me.mnuAdmin.Index = 5
        Me.mnuAdmin.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuIconAlignment, Me.mnuIconAdd, Me.mnuCheckStudSW, Me.mnuUpdateStudSW, Me.mnuChangeStudNames, Me.mnuStudSettings, Me.mnuLine, Me.mnuTutorAdd})
		Me.mnuAdmin.Text = "Admin"
		'
		'mnuIconAlignment
		'
		Me.mnuIconAlignment.Index = 0
		Me.mnuIconAlignment.Text = "Move and Align student icons"
		'
		'mnuIconAdd
		'
		Me.mnuIconAdd.Index = 1
		Me.mnuIconAdd.Text = "Add new student icons"
		'
		'mnuCheckStudSW
		'
		Me.mnuCheckStudSW.Index = 2
		Me.mnuCheckStudSW.Text = "Check students' software versions"
		'
		'mnuUpdateStudSW
		'
		Me.mnuUpdateStudSW.Index = 3
		Me.mnuUpdateStudSW.Text = "Update students' software..."
		'
		'mnuChangeStudNames
		'
		Me.mnuChangeStudNames.Index = 4
        Me.mnuChangeStudNames.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAskFromStudent, Me.mnuPCName, Me.mnuUserName, Me.mnuIPAddress, Me.mnuLDAPUserName, Me.mnuReadFromClassfile})
		Me.mnuChangeStudNames.Text = "Change student names to"
		'
		'mnuAskFromStudent
		'
		Me.mnuAskFromStudent.Index = 0
        Me.mnuAskFromStudent.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAskName, Me.mnuAskPosition, Me.mnuAskNameAndPos})
		Me.mnuAskFromStudent.Text = "Ask from students"
		'
		'mnuAskName
		'
		Me.mnuAskName.Index = 0
		Me.mnuAskName.Text = "Name"
		'
		'mnuAskPosition
		'
		Me.mnuAskPosition.Index = 1
		Me.mnuAskPosition.Text = "Position"
		'
		'mnuAskNameAndPos
		'
		Me.mnuAskNameAndPos.Index = 2
		Me.mnuAskNameAndPos.Text = "Name and position"
		'
		'mnuPCName
		'
		Me.mnuPCName.Index = 1
		Me.mnuPCName.Text = "PC Name"
		'
		'mnuUserName
		'
		Me.mnuUserName.Index = 2
		Me.mnuUserName.Text = "User name"
		'
		'mnuIPAddress
		'
		Me.mnuIPAddress.Index = 3
		Me.mnuIPAddress.Text = "IP address"
		'
		'mnuLDAPUserName
		'
		Me.mnuLDAPUserName.Index = 4
		Me.mnuLDAPUserName.Text = "mnuLDAPUserName"
		'
		'mnuReadFromClassfile
		'
		Me.mnuReadFromClassfile.Enabled = False
		Me.mnuReadFromClassfile.Index = 5
		Me.mnuReadFromClassfile.Text = "Read from current class file"
		'
		'mnuStudSettings
		'
		Me.mnuStudSettings.Index = 5
		Me.mnuStudSettings.Text = "Student settings..."
		'
		'mnuLine
		'
		Me.mnuLine.Index = 6
		Me.mnuLine.Text = "-"
		Me.mnuLine.Visible = False
		'
		'mnuTutorAdd
		'
		Me.mnuTutorAdd.Index = 7
		Me.mnuTutorAdd.Text = "Add/Remove Tutors..."
		Me.mnuTutorAdd.Visible = False
		'
        'mnuRippingTool
        '
        Me.mnuRippingTool.Index = 6
        Me.mnuRippingTool.Text = "Ripping Tool..."
        '
        'lblMainMenuHelp
		'
		Me.lblMainMenuHelp.AutoSize = True
		Me.lblMainMenuHelp.BackColor = System.Drawing.Color.Transparent
		Me.lblMainMenuHelp.ContextMenu = Me.cmnuHelp
		Me.lblMainMenuHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMainMenuHelp.Location = New System.Drawing.Point(315, TITLE_BAR_OVERLAP_HEIGHT)
		Me.lblMainMenuHelp.Name = "lblMainMenuHelp"
		Me.lblMainMenuHelp.Size = New System.Drawing.Size(37, 16)
		Me.lblMainMenuHelp.TabIndex = 4
		Me.lblMainMenuHelp.Text = "Help"
		Me.lblMainMenuHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lblMainMenuHelp.Visible = False
		'
		'cmnuHelp
		'
        Me.cmnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelp, Me.mnuLine1, Me.mnuVideos, Me.mnuInternet, Me.mnuCheckForUpdates, Me.mnuContactSupport, Me.mnuLine2, Me.mnuAbout})
		'
		'mnuHelp
		'
		Me.mnuHelp.Index = 0
		Me.mnuHelp.Text = "Help"
		'
		'mnuLine1
		'
		Me.mnuLine1.Index = 1
		Me.mnuLine1.Text = "-"
		'
		'mnuVideos
		'
		Me.mnuVideos.Index = 2
		Me.mnuVideos.Text = "Video Tutorials"
		'
		'mnuInternet
		'
		Me.mnuInternet.Index = 3
        Me.mnuInternet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWebSite})
		Me.mnuInternet.Text = "PRIDELIO on the Internet"
		'
		'mnuWebSite
		'
		Me.mnuWebSite.Index = 0
		Me.mnuWebSite.Text = "PRIDELIO Web Site"
		'
		'mnuUserClub
        '
        Me.mnuUserClub.Index = 1
        Me.mnuUserClub.Text = "User Club"
        '
        'mnuCheckForUpdates
		'
		Me.mnuCheckForUpdates.Enabled = False
        Me.mnuCheckForUpdates.Index = 4
		Me.mnuCheckForUpdates.Text = "Check for updates..."
		'
		'mnuContactSupport
		'
		Me.mnuContactSupport.Index = 5
		Me.mnuContactSupport.Text = "Contact Pridelio Support"
		'
		'mnuLine2
		'
        Me.mnuLine2.Index = 6
        Me.mnuLine2.Text = "-"
        '
        'mnuAbout
		'
		Me.mnuAbout.Index = 7
		Me.mnuAbout.Text = "About"
		'
		'lblAppStatus
		'
		Me.lblAppStatus.BackColor = System.Drawing.Color.Transparent
		Me.lblAppStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAppStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
		Me.lblAppStatus.Location = New System.Drawing.Point(4, 748)
		Me.lblAppStatus.Name = "lblAppStatus"
		Me.lblAppStatus.AutoSize = True
		Me.lblAppStatus.TabIndex = 14
		Me.lblAppStatus.Text = "lblAppStatus"
		Me.lblAppStatus.Visible = False
		'
		'picLogo
		'
		Me.picLogo.BackColor = System.Drawing.Color.Transparent
		Me.picLogo.Location = New System.Drawing.Point(10, TITLE_BAR_OVERLAP_HEIGHT)
		Me.picLogo.Name = "picLogo"
		Me.picLogo.Size = New System.Drawing.Size(188, 0)
		Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picLogo.TabIndex = TITLE_BAR_OVERLAP_HEIGHT
		Me.picLogo.TabStop = False
		Me.picLogo.Visible = False
		'
		'picTitleStretch
		'
        Me.picTitleStretch.Location = New System.Drawing.Point(0, 0)
        Me.picTitleStretch.Name = "picTitleStretch"
		Me.picTitleStretch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picTitleStretch.Size = New System.Drawing.Size(Me.Width, 38)
		Me.picTitleStretch.TabIndex = 16
		Me.picTitleStretch.TabStop = False
		Me.picTitleStretch.Visible = False
		'
		'picBottom
		'
        Me.picBottom.Location = New System.Drawing.Point(0, 759)
        Me.picBottom.Name = "picBottom"
		Me.picBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picBottom.Size = New System.Drawing.Size(577, 25)
		Me.picBottom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.picBottom.TabIndex = 20
		Me.picBottom.TabStop = False
		Me.picBottom.Visible = False
		'
		'picLeft
		'
        Me.picLeft.Location = New System.Drawing.Point(0, 38)
        Me.picLeft.Name = "picLeft"
        Me.picLeft.Size = New System.Drawing.Size(418, 680)
        Me.picLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLeft.TabIndex = 21
        Me.picLeft.TabStop = False
        Me.picLeft.Visible = False
        '
        'picResizeCorner
        '
        Me.picResizeCorner.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.picResizeCorner.BackColor = System.Drawing.Color.Transparent
        Me.picResizeCorner.Location = New System.Drawing.Point(553, 1)
        Me.picResizeCorner.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picResizeCorner.Name = "picResizeCorner"
        Me.picResizeCorner.Size = New System.Drawing.Size(24, 24)
        Me.picResizeCorner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picResizeCorner.TabIndex = 22
        Me.picResizeCorner.TabStop = False
        Me.picResizeCorner.Visible = False
        '
        'picResizeBottom
        '
        Me.picResizeBottom.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picResizeBottom.BackColor = System.Drawing.Color.Transparent
        Me.picResizeBottom.Location = New System.Drawing.Point(0, 13)
        Me.picResizeBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picResizeBottom.Name = "picResizeBottom"
        Me.picResizeBottom.Size = New System.Drawing.Size(553, 12)
        Me.picResizeBottom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picResizeBottom.TabIndex = 22
        Me.picResizeBottom.TabStop = False
        '
        'picResizeRight
        '
        Me.picResizeRight.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.picResizeRight.Location = New System.Drawing.Point(0, 0)
        Me.picResizeRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picResizeRight.Name = "picResizeRight"
        Me.picResizeRight.Size = New System.Drawing.Size(12, 24)
        Me.picResizeRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picResizeRight.TabIndex = 22
        Me.picResizeRight.TabStop = False
        '
        'lblVersionInfo
        '
        Me.lblVersionInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblVersionInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersionInfo.ForeColor = BRAND.CurrentBrand.ForeGroundColor()
        Me.lblVersionInfo.Location = New System.Drawing.Point(850, 2)
        Me.lblVersionInfo.Name = "lblVersionInfo"
        Me.lblVersionInfo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblVersionInfo.AutoSize = True
        Me.lblVersionInfo.TabIndex = 23
        Me.lblVersionInfo.Text = "lblVersionInfo"
        '
        'picAppMinimize
        '
        Me.picAppMinimize.BackColor = System.Drawing.Color.Transparent
        Me.picAppMinimize.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.picAppMinimize.Location = New System.Drawing.Point(964, 12)
        Me.picAppMinimize.Name = "picAppMinimize"
        Me.picAppMinimize.Size = New System.Drawing.Size(14, 14)
        Me.picAppMinimize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAppMinimize.TabIndex = 24
        Me.picAppMinimize.TabStop = False
        '
        'picAppMaximize
        '
        Me.picAppMaximize.BackColor = System.Drawing.Color.Transparent
        Me.picAppMaximize.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.picAppMaximize.Location = New System.Drawing.Point(992, 12)
        Me.picAppMaximize.Name = "picAppMaximize"
        Me.picAppMaximize.Size = New System.Drawing.Size(14, 14)
        Me.picAppMaximize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAppMaximize.TabIndex = 25
        Me.picAppMaximize.TabStop = False
        '
        'picAppClose
        '
        Me.picAppClose.BackColor = System.Drawing.Color.Transparent
        Me.picAppClose.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.picAppClose.Location = New System.Drawing.Point(1018, 12)
        Me.picAppClose.Name = "picAppClose"
        Me.picAppClose.Size = New System.Drawing.Size(14, 14)
        Me.picAppClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAppClose.TabIndex = 26
        Me.picAppClose.TabStop = False
        '
        'cmnuHiddenItems
        '
        Me.cmnuHiddenItems.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpenLogFile, Me.mnuSystemTest, Me.MenuItem1, Me.mnuApplyConnectionSettings, Me.mnuDisableAudio, Me.mnuDisableMixer, Me.mnuSendAndRun, Me.MenuItem2, Me.mnuSTMStatus, Me.mnuTestEnCulture})
        '
        'mnuOpenLogFile
        '
        Me.mnuOpenLogFile.Index = 0
        Me.mnuOpenLogFile.Text = "Open log file"
        '
        'mnuSystemTest
        '
        Me.mnuSystemTest.Index = 1
        Me.mnuSystemTest.Text = "System tests"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'mnuApplyConnectionSettings
        '
        Me.mnuApplyConnectionSettings.Index = 3
        Me.mnuApplyConnectionSettings.Text = "Apply Connection settings"
        '
        'mnuDisableAudio
        '
        Me.mnuDisableAudio.Index = 4
        Me.mnuDisableAudio.Text = "Disable audios "
        '
        'mnuDisableMixer
        '
        Me.mnuDisableMixer.Index = 5
        Me.mnuDisableMixer.Text = "Disable mixer"
        '
        'mnuSendAndRun
        '
        Me.mnuSendAndRun.Index = 6
        Me.mnuSendAndRun.Text = "Helper SendAndRun"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 7
        Me.MenuItem2.Text = "-"
        '
        'mnuSTMStatus
        '
        Me.mnuSTMStatus.Index = 8
        Me.mnuSTMStatus.Text = "STM status"
        '
        'mnuTestEnCulture
        '
        Me.mnuTestEnCulture.Index = 9
        Me.mnuTestEnCulture.Text = "Enable Test-English culture"
        '
        'mnuStreamCD
        '
        Me.mnuStreamCD.Index = -1
        Me.mnuStreamCD.Text = "Stream CD"
        '
        'lblClassInfo
        '
        Me.lblClassInfo.AutoSize = True
        Me.lblClassInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblClassInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClassInfo.Location = New System.Drawing.Point(447, 764)
        Me.lblClassInfo.Name = "lblClassInfo"
        Me.lblClassInfo.Size = New System.Drawing.Size(72, 13)
        Me.lblClassInfo.TabIndex = 33
        Me.lblClassInfo.Text = "lblClassInfo"
        Me.lblClassInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblException
        '
        Me.lblException.AutoSize = True
        Me.lblException.BackColor = System.Drawing.Color.Transparent
        Me.lblException.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblException.ForeColor = System.Drawing.Color.Red
        Me.lblException.Location = New System.Drawing.Point(383, 753)
        Me.lblException.Name = "lblException"
        Me.lblException.Size = New System.Drawing.Size(54, 16)
        Me.lblException.TabIndex = 34
        Me.lblException.Text = "oops...!"
        Me.lblException.Visible = False
        '
        'lnkCorridor
        '
        Me.lnkCorridor.AutoSize = True
        Me.lnkCorridor.LinkColor = System.Drawing.Color.Black
        Me.lnkCorridor.Location = New System.Drawing.Point(233, 752)
        Me.lnkCorridor.Name = "lnkCorridor"
        Me.lnkCorridor.Size = New System.Drawing.Size(57, 13)
        Me.lnkCorridor.TabIndex = 37
        Me.lnkCorridor.TabStop = True
        Me.lnkCorridor.Text = "lnkCorridor"
        Me.lnkCorridor.Visible = False
        '
        'lblTextLength
        '
        Me.lblTextLength.AutoSize = True
        Me.lblTextLength.BackColor = System.Drawing.Color.Transparent
        Me.lblTextLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTextLength.Location = New System.Drawing.Point(613, 718)
        Me.lblTextLength.Name = "lblTextLength"
        Me.lblTextLength.Size = New System.Drawing.Size(71, 13)
        Me.lblTextLength.TabIndex = 38
        Me.lblTextLength.Text = "lblTextLength"
        Me.lblTextLength.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTextLength.Visible = False
        '
        'tmrAppStatus
        '
        Me.tmrAppStatus.Interval = 3000
        '
        'pnlClassroomBG
        '
        Me.pnlClassroomBG.Controls.Add(Me.vscrollClassroom)
        Me.pnlClassroomBG.Controls.Add(Me.pnlClassroom)
        Me.pnlClassroomBG.Location = New System.Drawing.Point(444, 688)
        Me.pnlClassroomBG.Name = "pnlClassroomBG"
        Me.pnlClassroomBG.Size = New System.Drawing.Size(163, 60)
        Me.pnlClassroomBG.TabIndex = 41
        Me.pnlClassroomBG.Visible = False
        '
        'vscrollClassroom
        '
        Me.vscrollClassroom.Location = New System.Drawing.Point(132, 12)
        Me.vscrollClassroom.Name = "vscrollClassroom"
        Me.vscrollClassroom.Size = New System.Drawing.Size(19, 30)
        Me.vscrollClassroom.TabIndex = 1
        '
        'pnlClassroom
        '
        Me.pnlClassroom.BackColor = System.Drawing.Color.White
        Me.pnlClassroom.Location = New System.Drawing.Point(3, 5)
        Me.pnlClassroom.Name = "pnlClassroom"
        Me.pnlClassroom.Size = New System.Drawing.Size(91, 50)
        Me.pnlClassroom.TabIndex = 0
        '
        'picMessageInfo
        '
        Me.picMessageInfo.BackColor = System.Drawing.Color.Transparent
        Me.picMessageInfo.Location = New System.Drawing.Point(925, 764)
        Me.picMessageInfo.Name = "picMessageInfo"
        Me.picMessageInfo.Size = New System.Drawing.Size(21, 19)
        Me.picMessageInfo.TabIndex = 42
        Me.picMessageInfo.TabStop = False
        Me.picMessageInfo.Visible = False
        '
        'NotifyIconBind
        '
        Me.NotifyIconBind.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIconBind.BalloonTipTitle = "Study Tutor"
        Me.NotifyIconBind.Icon = CType(resources.GetObject("NotifyIconBind.Icon"), System.Drawing.Icon)
        Me.NotifyIconBind.Visible = True
        '
        'frmAppView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1000, 789)
        Me.ControlBox = False
        Me.Controls.Add(Me.picMessageInfo)
        Me.Controls.Add(Me.pnlClassroomBG)
        Me.Controls.Add(Me.lblTextLength)
        Me.Controls.Add(Me.lnkCorridor)
        Me.Controls.Add(Me.lblClassInfo)
        Me.Controls.Add(Me.lblMainMenuFile)
        Me.Controls.Add(Me.lblMainMenuTools)
        Me.Controls.Add(Me.lblMainMenuHelp)
        Me.Controls.Add(Me.lblException)
        Me.Controls.Add(Me.picAppClose)
        Me.Controls.Add(Me.picAppMaximize)
        Me.Controls.Add(Me.picAppMinimize)
        Me.Controls.Add(Me.lblVersionInfo)
        Me.picBottom.Controls.Add(Me.picResizeCorner)
        Me.picBottom.Controls.Add(Me.picResizeBottom)
        Me.Controls.Add(Me.picResizeRight)
        Me.Controls.Add(Me.picBottom)
        Me.Controls.Add(Me.picLeft)
        Me.Controls.Add(Me.picTitleStretch)
        Me.Controls.Add(Me.lblAppStatus)
        Me.Controls.Add(Me.picLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAppView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTitleStretch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picResizeBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picResizeCorner, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picResizeRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAppMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAppMaximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAppClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlClassroomBG.ResumeLayout(False)
        CType(Me.picMessageInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
