Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreferencies))
        Me.pnlTutor = New System.Windows.Forms.Panel
        Me.pnlTutorThumbnail = New System.Windows.Forms.Panel
        Me.chkThumbSpacing = New System.Windows.Forms.CheckBox
        Me.thumbSlider = New System.Windows.Forms.TrackBar
        Me.lblThumbnailMax = New System.Windows.Forms.Label
        Me.lblThumbnailMin = New System.Windows.Forms.Label
        Me.lblTutorThumbnail = New System.Windows.Forms.Label
        Me.pnlTutorLanguage = New System.Windows.Forms.Panel
        Me.chkListLanguage = New System.Windows.Forms.CheckBox
        Me.cboLanguages = New System.Windows.Forms.ComboBox
        Me.lblTutorLanguage = New System.Windows.Forms.Label
        Me.pnlTutorInfo = New System.Windows.Forms.Panel
        Me.lnkTutorNameEdit = New System.Windows.Forms.LinkLabel
        Me.lblTutorName = New System.Windows.Forms.Label
        Me.lblTutorInfo = New System.Windows.Forms.Label
        Me.pnlTutorSettings = New System.Windows.Forms.Panel
        Me.lnkAppListPathEdit = New System.Windows.Forms.LinkLabel
        Me.lnkAppListPath = New System.Windows.Forms.LinkLabel
        Me.lnkSessionFolderEdit = New System.Windows.Forms.LinkLabel
        Me.lnkSessionFolder = New System.Windows.Forms.LinkLabel
        Me.lnkExamTestFolderEdit = New System.Windows.Forms.LinkLabel
        Me.lnkExamTestFolder = New System.Windows.Forms.LinkLabel
        Me.lnkDocFolderEdit = New System.Windows.Forms.LinkLabel
        Me.lnkDocFolder = New System.Windows.Forms.LinkLabel
        Me.lnkVocabFolderEdit = New System.Windows.Forms.LinkLabel
        Me.lnkVocabFolder = New System.Windows.Forms.LinkLabel
        Me.lnkWebFilePathEdit = New System.Windows.Forms.LinkLabel
        Me.lnkWebFilePath = New System.Windows.Forms.LinkLabel
        Me.lnkMediaFileDirEdit = New System.Windows.Forms.LinkLabel
        Me.lnkMediaFileDir = New System.Windows.Forms.LinkLabel
        Me.lnkStudCollPathEdit = New System.Windows.Forms.LinkLabel
        Me.lnkStudCollPath = New System.Windows.Forms.LinkLabel
        Me.lnkClassDirEdit = New System.Windows.Forms.LinkLabel
        Me.lnkClassDir = New System.Windows.Forms.LinkLabel
        Me.lblTutorFolders = New System.Windows.Forms.Label
        Me.lnkExamColFolderEdit = New System.Windows.Forms.LinkLabel
        Me.lnkExamColFolder = New System.Windows.Forms.LinkLabel
        Me.lnkClassFileException = New System.Windows.Forms.LinkLabel
        Me.pnlLogin = New System.Windows.Forms.Panel
        Me.gbStudIdentification = New System.Windows.Forms.GroupBox
        Me.rbLoginName = New System.Windows.Forms.RadioButton
        Me.rbPCname = New System.Windows.Forms.RadioButton
        Me.lnkRestart = New System.Windows.Forms.LinkLabel
        Me.gbStudName = New System.Windows.Forms.GroupBox
        Me.rbStudNameAsk = New System.Windows.Forms.RadioButton
        Me.rbStudnameExisting = New System.Windows.Forms.RadioButton
        Me.rbStudNameUser = New System.Windows.Forms.RadioButton
        Me.rbStudNameIP = New System.Windows.Forms.RadioButton
        Me.rbStudNamePC = New System.Windows.Forms.RadioButton
        Me.rbStudNameLDAP = New System.Windows.Forms.RadioButton
        Me.lblTutorsDirectory = New System.Windows.Forms.Label
        Me.lblTutorsDirCaption = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblServerCaption = New System.Windows.Forms.Label
        Me.chkLoginRequest = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dlgClassFile = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.pnlExpandCollapse = New System.Windows.Forms.Panel
        Me.picCollapseAll = New System.Windows.Forms.PictureBox
        Me.picExpandAll = New System.Windows.Forms.PictureBox
        Me.pnlActivity = New System.Windows.Forms.Panel
        Me.chkExamActivity = New System.Windows.Forms.CheckBox
        Me.chkInterpretingSTSActivity = New System.Windows.Forms.CheckBox
        Me.chkPronunciationActivity = New System.Windows.Forms.CheckBox
        Me.chkVocabularyTest = New System.Windows.Forms.CheckBox
        Me.chkTutoring = New System.Windows.Forms.CheckBox
        Me.chkTelephone = New System.Windows.Forms.CheckBox
        Me.chkRoundTable = New System.Windows.Forms.CheckBox
        Me.chkReadingPractice = New System.Windows.Forms.CheckBox
        Me.chkModelImitation = New System.Windows.Forms.CheckBox
        Me.chkListeningComprehension = New System.Windows.Forms.CheckBox
        Me.chkDiscussion = New System.Windows.Forms.CheckBox
        Me.chkContentExercise = New System.Windows.Forms.CheckBox
        Me.chkVideoPairing = New System.Windows.Forms.CheckBox
        Me.chkTEM8 = New System.Windows.Forms.CheckBox
        Me.chkTEM4 = New System.Windows.Forms.CheckBox
        Me.chkViewAPExam = New System.Windows.Forms.CheckBox
        Me.lblActivity = New System.Windows.Forms.Label
        Me.chkTutoringMinimized = New System.Windows.Forms.CheckBox
        Me.pnlView = New System.Windows.Forms.Panel
        Me.lblView = New System.Windows.Forms.Label
        Me.pnlScreenTransfer = New System.Windows.Forms.Panel
        Me.chkStayOnTop = New System.Windows.Forms.CheckBox
        Me.chkFullScreen = New System.Windows.Forms.CheckBox
        Me.lblScreenTransfer = New System.Windows.Forms.Label
        Me.chkOnTheAir = New System.Windows.Forms.CheckBox
        Me.pnlInternet = New System.Windows.Forms.Panel
        Me.lnkInternetBrowser = New System.Windows.Forms.LinkLabel
        Me.chkBlockOtherBrowsers = New System.Windows.Forms.CheckBox
        Me.lnkInternetBrowserEdit = New System.Windows.Forms.LinkLabel
        Me.chkInternet = New System.Windows.Forms.CheckBox
        Me.lblInternet = New System.Windows.Forms.Label
        Me.pnlAudio = New System.Windows.Forms.Panel
        Me.chkMediaFileTransferMode = New System.Windows.Forms.CheckBox
        Me.chkDisableAudios = New System.Windows.Forms.CheckBox
        Me.lnkTutorPlayerEdit = New System.Windows.Forms.LinkLabel
        Me.lnkTutorPlayer = New System.Windows.Forms.LinkLabel
        Me.pnlMonitorLine = New System.Windows.Forms.Panel
        Me.lblMonitorLine = New System.Windows.Forms.Label
        Me.rbMicroPhone = New System.Windows.Forms.RadioButton
        Me.rbStereoMix = New System.Windows.Forms.RadioButton
        Me.lblAudio = New System.Windows.Forms.Label
        Me.chkVADCustomSettingsEnabled = New System.Windows.Forms.CheckBox
        Me.lblVADEnabled = New System.Windows.Forms.Label
        Me.rbVADOn = New System.Windows.Forms.RadioButton
        Me.rbVADOff = New System.Windows.Forms.RadioButton
        Me.tbVADSensitivity = New System.Windows.Forms.TrackBar
        Me.lblVADSensitivity = New System.Windows.Forms.Label
        Me.pnlFolders = New System.Windows.Forms.Panel
        Me.lblDefCollType = New System.Windows.Forms.Label
        Me.rbVMA = New System.Windows.Forms.RadioButton
        Me.rbMff = New System.Windows.Forms.RadioButton
        Me.rbWav = New System.Windows.Forms.RadioButton
        Me.rbMP3 = New System.Windows.Forms.RadioButton
        Me.chkFileAlwaysShare = New System.Windows.Forms.CheckBox
        Me.chkCollectSplitChannels = New System.Windows.Forms.CheckBox
        Me.chkFileLaunchMode = New System.Windows.Forms.CheckBox
        Me.lnkStudUpdPathEdit = New System.Windows.Forms.LinkLabel
        Me.lnkStudentUpdatePath = New System.Windows.Forms.LinkLabel
        Me.lblFolders = New System.Windows.Forms.Label
        Me.pnlAutoscan = New System.Windows.Forms.Panel
        Me.lnkAutoscanPeriod = New System.Windows.Forms.LinkLabel
        Me.lnkAutoscanScanOrder = New System.Windows.Forms.LinkLabel
        Me.lblAutoScan = New System.Windows.Forms.Label
        Me.pnlThumbNail = New System.Windows.Forms.Panel
        Me.lnkSnapshotInterval = New System.Windows.Forms.LinkLabel
        Me.lnkThumbNailInterval = New System.Windows.Forms.LinkLabel
        Me.lblThumbNail = New System.Windows.Forms.Label
        Me.pnlWlan = New System.Windows.Forms.Panel
        Me.lblLANConntype = New System.Windows.Forms.Label
        Me.rbMultipoint = New System.Windows.Forms.RadioButton
        Me.rbWLANFast = New System.Windows.Forms.RadioButton
        Me.chkUnicast = New System.Windows.Forms.CheckBox
        Me.rbWLANSlow = New System.Windows.Forms.RadioButton
        Me.rbLAN = New System.Windows.Forms.RadioButton
        Me.lblWlan = New System.Windows.Forms.Label
        Me.chkDisableScreenTransfer = New System.Windows.Forms.CheckBox
        Me.pnlTTS = New System.Windows.Forms.Panel
        Me.lblTTS = New System.Windows.Forms.Label
        Me.lblVoices = New System.Windows.Forms.Label
        Me.cboVoices = New System.Windows.Forms.ComboBox
        Me.lblPlaybackRate = New System.Windows.Forms.Label
        Me.tbPlaybackRate = New System.Windows.Forms.TrackBar
        Me.chkTTSBookmarks = New System.Windows.Forms.CheckBox
        Me.chkTTSSubtitles = New System.Windows.Forms.CheckBox
        Me.chkTTSBeep = New System.Windows.Forms.CheckBox
        Me.chkTTSSilence = New System.Windows.Forms.CheckBox
        Me.tbSilenceRatio = New System.Windows.Forms.TrackBar
        Me.lblRateFaster = New System.Windows.Forms.Label
        Me.lblRateSlower = New System.Windows.Forms.Label
        Me.lblRateDefault = New System.Windows.Forms.Label
        Me.PanelRateTBDefault = New System.Windows.Forms.Panel
        Me.PanelSilenceTBDefault = New System.Windows.Forms.Panel
        Me.lblSilenceDefault = New System.Windows.Forms.Label
        Me.lblSilenceMax = New System.Windows.Forms.Label
        Me.lblSilenceMin = New System.Windows.Forms.Label
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuPosition = New System.Windows.Forms.MenuItem
        Me.mnuPositionAsc = New System.Windows.Forms.MenuItem
        Me.mnuPositionDesc = New System.Windows.Forms.MenuItem
        Me.mnuName = New System.Windows.Forms.MenuItem
        Me.mnuNameAsc = New System.Windows.Forms.MenuItem
        Me.mnuNameDesc = New System.Windows.Forms.MenuItem
        Me.mnuLocation = New System.Windows.Forms.MenuItem
        Me.mnuFrontToBack = New System.Windows.Forms.MenuItem
        Me.mnuFrontToBackLeftToRight = New System.Windows.Forms.MenuItem
        Me.mnuFrontToBackRightToLeft = New System.Windows.Forms.MenuItem
        Me.mnuBackToFront = New System.Windows.Forms.MenuItem
        Me.mnuBackToFrntLeftToRight = New System.Windows.Forms.MenuItem
        Me.mnuBackToFrntRightToLeft = New System.Windows.Forms.MenuItem
        Me.pnlLiveStream = New System.Windows.Forms.Panel
        Me.lnkStreamCompnentMissing = New System.Windows.Forms.LinkLabel
        Me.gbVideoInput = New System.Windows.Forms.GroupBox
        Me.rbSVideo1 = New System.Windows.Forms.RadioButton
        Me.rbCompViaSvideo = New System.Windows.Forms.RadioButton
        Me.rbComposite2 = New System.Windows.Forms.RadioButton
        Me.rbComposite1 = New System.Windows.Forms.RadioButton
        Me.lblSelectedStreamer = New System.Windows.Forms.Label
        Me.lblSelectedStreamerCaption = New System.Windows.Forms.Label
        Me.gbDeinterlace = New System.Windows.Forms.GroupBox
        Me.rbDeinterlaceX = New System.Windows.Forms.RadioButton
        Me.rbDeinterlaceScale = New System.Windows.Forms.RadioButton
        Me.rbDeinterlaceNone = New System.Windows.Forms.RadioButton
        Me.gbNorm = New System.Windows.Forms.GroupBox
        Me.rbNormNTSC = New System.Windows.Forms.RadioButton
        Me.rbNormPal = New System.Windows.Forms.RadioButton
        Me.gbVideoSize = New System.Windows.Forms.GroupBox
        Me.rbVideoSizeGCIF = New System.Windows.Forms.RadioButton
        Me.rbVideoSizeCIF = New System.Windows.Forms.RadioButton
        Me.rbVideoSizeD1 = New System.Windows.Forms.RadioButton
        Me.gbStreamRate = New System.Windows.Forms.GroupBox
        Me.rbStreamRateMobile = New System.Windows.Forms.RadioButton
        Me.rbStreamRateLow = New System.Windows.Forms.RadioButton
        Me.rbStreamRateMedium = New System.Windows.Forms.RadioButton
        Me.rbStreamRateHigh = New System.Windows.Forms.RadioButton
        Me.rbStreamRateBest = New System.Windows.Forms.RadioButton
        Me.lstStreamers = New System.Windows.Forms.ListView
        Me.colAddress = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.lblStreamers = New System.Windows.Forms.Label
        Me.pnlWait = New System.Windows.Forms.Panel
        Me.lnkWaitCancel = New System.Windows.Forms.LinkLabel
        Me.lblWait = New System.Windows.Forms.Label
        Me.pnlSystem = New System.Windows.Forms.Panel
        Me.pnlSystemConfig = New System.Windows.Forms.Panel
        Me.btnSystemConfig = New System.Windows.Forms.Button
        Me.lblSystemConfigCaption = New System.Windows.Forms.Label
        Me.pnlLogs = New System.Windows.Forms.Panel
        Me.lnkLogsRemove = New System.Windows.Forms.LinkLabel
        Me.lnkLogsTutor = New System.Windows.Forms.LinkLabel
        Me.lnkLogsCompress = New System.Windows.Forms.LinkLabel
        Me.lnkLogsOpen = New System.Windows.Forms.LinkLabel
        Me.rbLogsExtended = New System.Windows.Forms.RadioButton
        Me.rbLogsStandard = New System.Windows.Forms.RadioButton
        Me.lblLogsCaption = New System.Windows.Forms.Label
        Me.lnkTutorFileException = New System.Windows.Forms.LinkLabel
        Me.lnkApplicationException = New System.Windows.Forms.LinkLabel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.tmrWaitMessage = New System.Windows.Forms.Timer(Me.components)
        Me.tmrThumbnail = New System.Windows.Forms.Timer(Me.components)
        Me.lblSelectActivities = New System.Windows.Forms.Label
        Me.pnlTutor.SuspendLayout()
        Me.pnlTutorThumbnail.SuspendLayout()
        CType(Me.thumbSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTutorLanguage.SuspendLayout()
        Me.pnlTutorInfo.SuspendLayout()
        Me.pnlTutorSettings.SuspendLayout()
        Me.pnlLogin.SuspendLayout()
        Me.gbStudIdentification.SuspendLayout()
        Me.gbStudName.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.pnlExpandCollapse.SuspendLayout()
        CType(Me.picCollapseAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExpandAll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlActivity.SuspendLayout()
        Me.pnlView.SuspendLayout()
        Me.pnlScreenTransfer.SuspendLayout()
        Me.pnlInternet.SuspendLayout()
        Me.pnlAudio.SuspendLayout()
        Me.pnlMonitorLine.SuspendLayout()
        CType(Me.tbVADSensitivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFolders.SuspendLayout()
        Me.pnlAutoscan.SuspendLayout()
        Me.pnlThumbNail.SuspendLayout()
        Me.pnlWlan.SuspendLayout()
        Me.pnlTTS.SuspendLayout()
        CType(Me.tbPlaybackRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbSilenceRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLiveStream.SuspendLayout()
        Me.gbVideoInput.SuspendLayout()
        Me.gbDeinterlace.SuspendLayout()
        Me.gbNorm.SuspendLayout()
        Me.gbVideoSize.SuspendLayout()
        Me.gbStreamRate.SuspendLayout()
        Me.pnlWait.SuspendLayout()
        Me.pnlSystem.SuspendLayout()
        Me.pnlSystemConfig.SuspendLayout()
        Me.pnlLogs.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTutor
        '
        Me.pnlTutor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTutor.Controls.Add(Me.pnlTutorThumbnail)
        Me.pnlTutor.Controls.Add(Me.pnlTutorLanguage)
        Me.pnlTutor.Controls.Add(Me.pnlTutorInfo)
        Me.pnlTutor.Controls.Add(Me.pnlTutorSettings)
        Me.pnlTutor.Controls.Add(Me.lnkClassFileException)
        Me.pnlTutor.Location = New System.Drawing.Point(GAP_X, 185)
        Me.pnlTutor.Name = "pnlTutor"
        Me.pnlTutor.Size = New System.Drawing.Size(388, 545)
        Me.pnlTutor.TabIndex = 2
        '
        'pnlTutorThumbnail
        '
        Me.pnlTutorThumbnail.Controls.Add(Me.chkThumbSpacing)
        Me.pnlTutorThumbnail.Controls.Add(Me.thumbSlider)
        Me.pnlTutorThumbnail.Controls.Add(Me.lblThumbnailMax)
        Me.pnlTutorThumbnail.Controls.Add(Me.lblThumbnailMin)
        Me.pnlTutorThumbnail.Controls.Add(Me.lblTutorThumbnail)
        Me.pnlTutorThumbnail.Location = New System.Drawing.Point(8, 482)
        Me.pnlTutorThumbnail.Name = "pnlTutorThumbnail"
        Me.pnlTutorThumbnail.Size = New System.Drawing.Size(492, 54)
        Me.pnlTutorThumbnail.TabIndex = 56
        '
        'chkThumbSpacing
        '
        Me.chkThumbSpacing.AutoSize = True
        Me.chkThumbSpacing.Location = New System.Drawing.Point(262, 12)
        Me.chkThumbSpacing.Name = "chkThumbSpacing"
        Me.chkThumbSpacing.Size = New System.Drawing.Size(116, 17)
        Me.chkThumbSpacing.TabIndex = 35
        Me.chkThumbSpacing.Text = "chkThumbSpacing"
        Me.chkThumbSpacing.UseVisualStyleBackColor = True
        '
        'thumbSlider
        '
        Me.thumbSlider.Location = New System.Drawing.Point(97, 31)
        Me.thumbSlider.Name = "thumbSlider"
        Me.thumbSlider.Size = New System.Drawing.Size(160, 42)
        Me.thumbSlider.TabIndex = 34
        Me.thumbSlider.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'lblThumbnailMax
        '
        Me.lblThumbnailMax.AutoSize = True
        Me.lblThumbnailMax.BackColor = System.Drawing.Color.Transparent
        Me.lblThumbnailMax.Location = New System.Drawing.Point(249, 31)
        Me.lblThumbnailMax.Name = "lblThumbnailMax"
        Me.lblThumbnailMax.Size = New System.Drawing.Size(86, 13)
        Me.lblThumbnailMax.TabIndex = 33
        Me.lblThumbnailMax.Text = "lblThumbnailMax"
        Me.lblThumbnailMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblThumbnailMin
        '
        Me.lblThumbnailMin.AutoSize = True
        Me.lblThumbnailMin.BackColor = System.Drawing.Color.Transparent
        Me.lblThumbnailMin.Location = New System.Drawing.Point(18, 31)
        Me.lblThumbnailMin.Name = "lblThumbnailMin"
        Me.lblThumbnailMin.Size = New System.Drawing.Size(83, 13)
        Me.lblThumbnailMin.TabIndex = 32
        Me.lblThumbnailMin.Text = "lblThumbnailMin"
        Me.lblThumbnailMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTutorThumbnail
        '
        Me.lblTutorThumbnail.AutoSize = True
        Me.lblTutorThumbnail.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorThumbnail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorThumbnail.Location = New System.Drawing.Point(12, GAP_Y)
        Me.lblTutorThumbnail.Name = "lblTutorThumbnail"
        Me.lblTutorThumbnail.Size = New System.Drawing.Size(108, 13)
        Me.lblTutorThumbnail.TabIndex = 9
        Me.lblTutorThumbnail.Text = "lblTutorThumbnail"
        Me.lblTutorThumbnail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTutorLanguage
        '
        Me.pnlTutorLanguage.Controls.Add(Me.chkListLanguage)
        Me.pnlTutorLanguage.Controls.Add(Me.cboLanguages)
        Me.pnlTutorLanguage.Controls.Add(Me.lblTutorLanguage)
        Me.pnlTutorLanguage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTutorLanguage.Location = New System.Drawing.Point(0, 72)
        Me.pnlTutorLanguage.Name = "pnlTutorLanguage"
        Me.pnlTutorLanguage.Size = New System.Drawing.Size(386, 136)
        Me.pnlTutorLanguage.TabIndex = 33
        '
        'chkListLanguage
        '
        Me.chkListLanguage.Location = New System.Drawing.Point(24, 72)
        Me.chkListLanguage.Name = "chkListLanguage"
        Me.chkListLanguage.Size = New System.Drawing.Size(208, 32)
        Me.chkListLanguage.TabIndex = 30
        Me.chkListLanguage.Text = "chkListLanguage"
        Me.chkListLanguage.Visible = False
        '
        'cboLanguages
        '
        Me.cboLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguages.Location = New System.Drawing.Point(24, 40)
        Me.cboLanguages.Name = "cboLanguages"
        Me.cboLanguages.Size = New System.Drawing.Size(214, 21)
        Me.cboLanguages.TabIndex = 29
        Me.cboLanguages.Visible = False
        '
        'lblTutorLanguage
        '
        Me.lblTutorLanguage.AutoSize = True
        Me.lblTutorLanguage.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorLanguage.Location = New System.Drawing.Point(16, 16)
        Me.lblTutorLanguage.Name = "lblTutorLanguage"
        Me.lblTutorLanguage.Size = New System.Drawing.Size(106, 13)
        Me.lblTutorLanguage.TabIndex = 28
        Me.lblTutorLanguage.Text = "lblTutorLanguage"
        Me.lblTutorLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTutorLanguage.Visible = False
        '
        'pnlTutorInfo
        '
        Me.pnlTutorInfo.Controls.Add(Me.lnkTutorNameEdit)
        Me.pnlTutorInfo.Controls.Add(Me.lblTutorName)
        Me.pnlTutorInfo.Controls.Add(Me.lblTutorInfo)
        Me.pnlTutorInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTutorInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlTutorInfo.Name = "pnlTutorInfo"
        Me.pnlTutorInfo.Size = New System.Drawing.Size(386, 72)
        Me.pnlTutorInfo.TabIndex = 36
        '
        'lnkTutorNameEdit
        '
        Me.lnkTutorNameEdit.AutoSize = True
        Me.lnkTutorNameEdit.Location = New System.Drawing.Point(127, 28)
        Me.lnkTutorNameEdit.Name = "lnkTutorNameEdit"
        Me.lnkTutorNameEdit.Size = New System.Drawing.Size(92, 13)
        Me.lnkTutorNameEdit.TabIndex = 35
        Me.lnkTutorNameEdit.TabStop = True
        Me.lnkTutorNameEdit.Text = "lnkTutorNameEdit"
        '
        'lblTutorName
        '
        Me.lblTutorName.AutoSize = True
        Me.lblTutorName.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorName.Location = New System.Drawing.Point(16, 32)
        Me.lblTutorName.Name = "lblTutorName"
        Me.lblTutorName.Size = New System.Drawing.Size(70, 13)
        Me.lblTutorName.TabIndex = 34
        Me.lblTutorName.Text = "lblTutorName"
        Me.lblTutorName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTutorInfo
        '
        Me.lblTutorInfo.AutoSize = True
        Me.lblTutorInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorInfo.Location = New System.Drawing.Point(16, 8)
        Me.lblTutorInfo.Name = "lblTutorInfo"
        Me.lblTutorInfo.Size = New System.Drawing.Size(72, 13)
        Me.lblTutorInfo.TabIndex = 33
        Me.lblTutorInfo.Text = "lblTutorInfo"
        Me.lblTutorInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTutorSettings
        '
        Me.pnlTutorSettings.Controls.Add(Me.lnkAppListPathEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkAppListPath)
        Me.pnlTutorSettings.Controls.Add(Me.lnkSessionFolderEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkSessionFolder)
        Me.pnlTutorSettings.Controls.Add(Me.lnkExamTestFolderEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkExamTestFolder)
        Me.pnlTutorSettings.Controls.Add(Me.lnkDocFolderEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkDocFolder)
        Me.pnlTutorSettings.Controls.Add(Me.lnkVocabFolderEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkVocabFolder)
        Me.pnlTutorSettings.Controls.Add(Me.lnkWebFilePathEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkWebFilePath)
        Me.pnlTutorSettings.Controls.Add(Me.lnkMediaFileDirEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkMediaFileDir)
        Me.pnlTutorSettings.Controls.Add(Me.lnkStudCollPathEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkStudCollPath)
        Me.pnlTutorSettings.Controls.Add(Me.lnkClassDirEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkClassDir)
        Me.pnlTutorSettings.Controls.Add(Me.lblTutorFolders)
        Me.pnlTutorSettings.Controls.Add(Me.lnkExamColFolderEdit)
        Me.pnlTutorSettings.Controls.Add(Me.lnkExamColFolder)
        Me.pnlTutorSettings.Location = New System.Drawing.Point(8, 224)
        Me.pnlTutorSettings.Name = "pnlTutorSettings"
        Me.pnlTutorSettings.Size = New System.Drawing.Size(368, 248)
        Me.pnlTutorSettings.TabIndex = 55
        '
        'lnkAppListPathEdit
        '
        Me.lnkAppListPathEdit.AutoSize = True
        Me.lnkAppListPathEdit.Location = New System.Drawing.Point(165, 148)
        Me.lnkAppListPathEdit.Name = "lnkAppListPathEdit"
        Me.lnkAppListPathEdit.Size = New System.Drawing.Size(96, 13)
        Me.lnkAppListPathEdit.TabIndex = 32
        Me.lnkAppListPathEdit.TabStop = True
        Me.lnkAppListPathEdit.Text = "lnkAppListPathEdit"
        '
        'lnkAppListPath
        '
        Me.lnkAppListPath.AutoSize = True
        Me.lnkAppListPath.Location = New System.Drawing.Point(29, 148)
        Me.lnkAppListPath.Name = "lnkAppListPath"
        Me.lnkAppListPath.Size = New System.Drawing.Size(78, 13)
        Me.lnkAppListPath.TabIndex = 31
        Me.lnkAppListPath.TabStop = True
        Me.lnkAppListPath.Text = "lnkAppListPath"
        '
        'lnkSessionFolderEdit
        '
        Me.lnkSessionFolderEdit.AutoSize = True
        Me.lnkSessionFolderEdit.Location = New System.Drawing.Point(160, 80)
        Me.lnkSessionFolderEdit.Name = "lnkSessionFolderEdit"
        Me.lnkSessionFolderEdit.Size = New System.Drawing.Size(105, 13)
        Me.lnkSessionFolderEdit.TabIndex = 30
        Me.lnkSessionFolderEdit.TabStop = True
        Me.lnkSessionFolderEdit.Text = "lnkSessionFolderEdit"
        '
        'lnkSessionFolder
        '
        Me.lnkSessionFolder.AutoSize = True
        Me.lnkSessionFolder.Location = New System.Drawing.Point(24, 80)
        Me.lnkSessionFolder.Name = "lnkSessionFolder"
        Me.lnkSessionFolder.Size = New System.Drawing.Size(87, 13)
        Me.lnkSessionFolder.TabIndex = 29
        Me.lnkSessionFolder.TabStop = True
        Me.lnkSessionFolder.Text = "lnkSessionFolder"
        '
        'lnkExamTestFolderEdit
        '
        Me.lnkExamTestFolderEdit.AutoSize = True
        Me.lnkExamTestFolderEdit.Location = New System.Drawing.Point(160, 196)
        Me.lnkExamTestFolderEdit.Name = "lnkExamTestFolderEdit"
        Me.lnkExamTestFolderEdit.Size = New System.Drawing.Size(115, 13)
        Me.lnkExamTestFolderEdit.TabIndex = 28
        Me.lnkExamTestFolderEdit.TabStop = True
        Me.lnkExamTestFolderEdit.Text = "lnkExamTestFolderEdit"
        '
        'lnkExamTestFolder
        '
        Me.lnkExamTestFolder.AutoSize = True
        Me.lnkExamTestFolder.Location = New System.Drawing.Point(24, 196)
        Me.lnkExamTestFolder.Name = "lnkExamTestFolder"
        Me.lnkExamTestFolder.Size = New System.Drawing.Size(97, 13)
        Me.lnkExamTestFolder.TabIndex = 27
        Me.lnkExamTestFolder.TabStop = True
        Me.lnkExamTestFolder.Text = "lnkExamTestFolder"
        '
        'lnkDocFolderEdit
        '
        Me.lnkDocFolderEdit.AutoSize = True
        Me.lnkDocFolderEdit.Location = New System.Drawing.Point(160, 172)
        Me.lnkDocFolderEdit.Name = "lnkDocFolderEdit"
        Me.lnkDocFolderEdit.Size = New System.Drawing.Size(88, 13)
        Me.lnkDocFolderEdit.TabIndex = 24
        Me.lnkDocFolderEdit.TabStop = True
        Me.lnkDocFolderEdit.Text = "lnkDocFolderEdit"
        '
        'lnkDocFolder
        '
        Me.lnkDocFolder.AutoSize = True
        Me.lnkDocFolder.Location = New System.Drawing.Point(24, 172)
        Me.lnkDocFolder.Name = "lnkDocFolder"
        Me.lnkDocFolder.Size = New System.Drawing.Size(70, 13)
        Me.lnkDocFolder.TabIndex = 23
        Me.lnkDocFolder.TabStop = True
        Me.lnkDocFolder.Text = "lnkDocFolder"
        '
        'lnkVocabFolderEdit
        '
        Me.lnkVocabFolderEdit.AutoSize = True
        Me.lnkVocabFolderEdit.Location = New System.Drawing.Point(160, 172)
        Me.lnkVocabFolderEdit.Name = "lnkVocabFolderEdit"
        Me.lnkVocabFolderEdit.Size = New System.Drawing.Size(99, 13)
        Me.lnkVocabFolderEdit.TabIndex = INDENT
        Me.lnkVocabFolderEdit.TabStop = True
        Me.lnkVocabFolderEdit.Text = "lnkVocabFolderEdit"
        '
        'lnkVocabFolder
        '
        Me.lnkVocabFolder.AutoSize = True
        Me.lnkVocabFolder.Location = New System.Drawing.Point(24, 172)
        Me.lnkVocabFolder.Name = "lnkVocabFolder"
        Me.lnkVocabFolder.Size = New System.Drawing.Size(81, 13)
        Me.lnkVocabFolder.TabIndex = 25
        Me.lnkVocabFolder.TabStop = True
        Me.lnkVocabFolder.Text = "lnkVocabFolder"
        '
        'lnkWebFilePathEdit
        '
        Me.lnkWebFilePathEdit.AutoSize = True
        Me.lnkWebFilePathEdit.Location = New System.Drawing.Point(160, 128)
        Me.lnkWebFilePathEdit.Name = "lnkWebFilePathEdit"
        Me.lnkWebFilePathEdit.Size = New System.Drawing.Size(100, 13)
        Me.lnkWebFilePathEdit.TabIndex = 22
        Me.lnkWebFilePathEdit.TabStop = True
        Me.lnkWebFilePathEdit.Text = "lnkWebFilePathEdit"
        '
        'lnkWebFilePath
        '
        Me.lnkWebFilePath.AutoSize = True
        Me.lnkWebFilePath.Location = New System.Drawing.Point(24, 128)
        Me.lnkWebFilePath.Name = "lnkWebFilePath"
        Me.lnkWebFilePath.Size = New System.Drawing.Size(82, 13)
        Me.lnkWebFilePath.TabIndex = 21
        Me.lnkWebFilePath.TabStop = True
        Me.lnkWebFilePath.Text = "lnkWebFilePath"
        '
        'lnkMediaFileDirEdit
        '
        Me.lnkMediaFileDirEdit.AutoSize = True
        Me.lnkMediaFileDirEdit.Location = New System.Drawing.Point(160, 104)
        Me.lnkMediaFileDirEdit.Name = "lnkMediaFileDirEdit"
        Me.lnkMediaFileDirEdit.Size = New System.Drawing.Size(97, 13)
        Me.lnkMediaFileDirEdit.TabIndex = GAP_X
        Me.lnkMediaFileDirEdit.TabStop = True
        Me.lnkMediaFileDirEdit.Text = "lnkMediaFileDirEdit"
        '
        'lnkMediaFileDir
        '
        Me.lnkMediaFileDir.AutoSize = True
        Me.lnkMediaFileDir.Location = New System.Drawing.Point(24, 104)
        Me.lnkMediaFileDir.Name = "lnkMediaFileDir"
        Me.lnkMediaFileDir.Size = New System.Drawing.Size(79, 13)
        Me.lnkMediaFileDir.TabIndex = 19
        Me.lnkMediaFileDir.TabStop = True
        Me.lnkMediaFileDir.Text = "lnkMediaFileDir"
        '
        'lnkStudCollPathEdit
        '
        Me.lnkStudCollPathEdit.AutoSize = True
        Me.lnkStudCollPathEdit.Location = New System.Drawing.Point(160, 56)
        Me.lnkStudCollPathEdit.Name = "lnkStudCollPathEdit"
        Me.lnkStudCollPathEdit.Size = New System.Drawing.Size(100, 13)
        Me.lnkStudCollPathEdit.TabIndex = 18
        Me.lnkStudCollPathEdit.TabStop = True
        Me.lnkStudCollPathEdit.Text = "lnkStudCollPathEdit"
        '
        'lnkStudCollPath
        '
        Me.lnkStudCollPath.AutoSize = True
        Me.lnkStudCollPath.Location = New System.Drawing.Point(24, 56)
        Me.lnkStudCollPath.Name = "lnkStudCollPath"
        Me.lnkStudCollPath.Size = New System.Drawing.Size(82, 13)
        Me.lnkStudCollPath.TabIndex = 17
        Me.lnkStudCollPath.TabStop = True
        Me.lnkStudCollPath.Text = "lnkStudCollPath"
        '
        'lnkClassDirEdit
        '
        Me.lnkClassDirEdit.AutoSize = True
        Me.lnkClassDirEdit.Location = New System.Drawing.Point(160, 32)
        Me.lnkClassDirEdit.Name = "lnkClassDirEdit"
        Me.lnkClassDirEdit.Size = New System.Drawing.Size(77, 13)
        Me.lnkClassDirEdit.TabIndex = 16
        Me.lnkClassDirEdit.TabStop = True
        Me.lnkClassDirEdit.Text = "lnkClassDirEdit"
        '
        'lnkClassDir
        '
        Me.lnkClassDir.AutoSize = True
        Me.lnkClassDir.Location = New System.Drawing.Point(24, 32)
        Me.lnkClassDir.Name = "lnkClassDir"
        Me.lnkClassDir.Size = New System.Drawing.Size(59, 13)
        Me.lnkClassDir.TabIndex = 15
        Me.lnkClassDir.TabStop = True
        Me.lnkClassDir.Text = "lnkClassDir"
        '
        'lblTutorFolders
        '
        Me.lblTutorFolders.AutoSize = True
        Me.lblTutorFolders.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorFolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorFolders.Location = New System.Drawing.Point(24, 8)
        Me.lblTutorFolders.Name = "lblTutorFolders"
        Me.lblTutorFolders.Size = New System.Drawing.Size(91, 13)
        Me.lblTutorFolders.TabIndex = 14
        Me.lblTutorFolders.Text = "lblTutorFolders"
        '
        'lnkExamColFolderEdit
        '
        Me.lnkExamColFolderEdit.AutoSize = True
        Me.lnkExamColFolderEdit.Location = New System.Drawing.Point(160, 228)
        Me.lnkExamColFolderEdit.Name = "lnkExamColFolderEdit"
        Me.lnkExamColFolderEdit.Size = New System.Drawing.Size(109, 13)
        Me.lnkExamColFolderEdit.TabIndex = 13
        Me.lnkExamColFolderEdit.TabStop = True
        Me.lnkExamColFolderEdit.Text = "lnkExamColFolderEdit"
        '
        'lnkExamColFolder
        '
        Me.lnkExamColFolder.AutoSize = True
        Me.lnkExamColFolder.Location = New System.Drawing.Point(24, 228)
        Me.lnkExamColFolder.Name = "lnkExamColFolder"
        Me.lnkExamColFolder.Size = New System.Drawing.Size(91, 13)
        Me.lnkExamColFolder.TabIndex = 12
        Me.lnkExamColFolder.TabStop = True
        Me.lnkExamColFolder.Text = "lnkExamColFolder"
        '
        'lnkClassFileException
        '
        Me.lnkClassFileException.AutoSize = True
        Me.lnkClassFileException.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkClassFileException.Location = New System.Drawing.Point(272, 486)
        Me.lnkClassFileException.Name = "lnkClassFileException"
        Me.lnkClassFileException.Size = New System.Drawing.Size(130, 13)
        Me.lnkClassFileException.TabIndex = 30
        Me.lnkClassFileException.TabStop = True
        Me.lnkClassFileException.Text = "lnkClassFileException"
        Me.lnkClassFileException.Visible = False
        '
        'pnlLogin
        '
        Me.pnlLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLogin.Controls.Add(Me.gbStudIdentification)
        Me.pnlLogin.Controls.Add(Me.lnkRestart)
        Me.pnlLogin.Controls.Add(Me.gbStudName)
        Me.pnlLogin.Controls.Add(Me.lblTutorsDirectory)
        Me.pnlLogin.Controls.Add(Me.lblTutorsDirCaption)
        Me.pnlLogin.Controls.Add(Me.lblServer)
        Me.pnlLogin.Controls.Add(Me.lblServerCaption)
        Me.pnlLogin.Controls.Add(Me.chkLoginRequest)
        Me.pnlLogin.Location = New System.Drawing.Point(435, 148)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(468, 512)
        Me.pnlLogin.TabIndex = 4
        Me.pnlLogin.Visible = False
        '
        'gbStudIdentification
        '
        Me.gbStudIdentification.Controls.Add(Me.rbLoginName)
        Me.gbStudIdentification.Controls.Add(Me.rbPCname)
        Me.gbStudIdentification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbStudIdentification.Location = New System.Drawing.Point(GAP_X, 356)
        Me.gbStudIdentification.Name = "gbStudIdentification"
        Me.gbStudIdentification.Size = New System.Drawing.Size(408, 92)
        Me.gbStudIdentification.TabIndex = 28
        Me.gbStudIdentification.TabStop = False
        Me.gbStudIdentification.Text = "gbStudIdentification"
        '
        'rbLoginName
        '
        Me.rbLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbLoginName.Location = New System.Drawing.Point(16, 44)
        Me.rbLoginName.Name = "rbLoginName"
        Me.rbLoginName.Size = New System.Drawing.Size(370, 18)
        Me.rbLoginName.TabIndex = 18
        Me.rbLoginName.Text = "rbLoginName"
        '
        'rbPCname
        '
        Me.rbPCname.Checked = True
        Me.rbPCname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPCname.Location = New System.Drawing.Point(16, 24)
        Me.rbPCname.Name = "rbPCname"
        Me.rbPCname.Size = New System.Drawing.Size(370, 18)
        Me.rbPCname.TabIndex = 17
        Me.rbPCname.TabStop = True
        Me.rbPCname.Text = "rbPCname"
        '
        'lnkRestart
        '
        Me.lnkRestart.AutoSize = True
        Me.lnkRestart.Location = New System.Drawing.Point(190, 76)
        Me.lnkRestart.Name = "lnkRestart"
        Me.lnkRestart.Size = New System.Drawing.Size(55, 13)
        Me.lnkRestart.TabIndex = 27
        Me.lnkRestart.TabStop = True
        Me.lnkRestart.Text = "lnkRestart"
        '
        'gbStudName
        '
        Me.gbStudName.Controls.Add(Me.rbStudNameAsk)
        Me.gbStudName.Controls.Add(Me.rbStudnameExisting)
        Me.gbStudName.Controls.Add(Me.rbStudNameUser)
        Me.gbStudName.Controls.Add(Me.rbStudNameIP)
        Me.gbStudName.Controls.Add(Me.rbStudNamePC)
        Me.gbStudName.Controls.Add(Me.rbStudNameLDAP)
        Me.gbStudName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbStudName.Location = New System.Drawing.Point(22, 183)
        Me.gbStudName.Name = "gbStudName"
        Me.gbStudName.Size = New System.Drawing.Size(408, 168)
        Me.gbStudName.TabIndex = INDENT
        Me.gbStudName.TabStop = False
        Me.gbStudName.Text = "gbStudName"
        '
        'rbStudNameAsk
        '
        Me.rbStudNameAsk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbStudNameAsk.Location = New System.Drawing.Point(16, 112)
        Me.rbStudNameAsk.Name = "rbStudNameAsk"
        Me.rbStudNameAsk.Size = New System.Drawing.Size(370, 18)
        Me.rbStudNameAsk.TabIndex = 18
        Me.rbStudNameAsk.Text = "rbStudNameAsk"
        '
        'rbStudnameExisting
        '
        Me.rbStudnameExisting.Checked = True
        Me.rbStudnameExisting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbStudnameExisting.Location = New System.Drawing.Point(16, 24)
        Me.rbStudnameExisting.Name = "rbStudnameExisting"
        Me.rbStudnameExisting.Size = New System.Drawing.Size(370, 18)
        Me.rbStudnameExisting.TabIndex = 17
        Me.rbStudnameExisting.TabStop = True
        Me.rbStudnameExisting.Text = "rbStudnameExisting"
        '
        'rbStudNameUser
        '
        Me.rbStudNameUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbStudNameUser.Location = New System.Drawing.Point(16, 48)
        Me.rbStudNameUser.Name = "rbStudNameUser"
        Me.rbStudNameUser.Size = New System.Drawing.Size(362, 18)
        Me.rbStudNameUser.TabIndex = 16
        Me.rbStudNameUser.Text = "rbStudNameUser"
        '
        'rbStudNameIP
        '
        Me.rbStudNameIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbStudNameIP.Location = New System.Drawing.Point(16, 96)
        Me.rbStudNameIP.Name = "rbStudNameIP"
        Me.rbStudNameIP.Size = New System.Drawing.Size(362, 16)
        Me.rbStudNameIP.TabIndex = 15
        Me.rbStudNameIP.Text = "rbStudNameIP"
        '
        'rbStudNamePC
        '
        Me.rbStudNamePC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbStudNamePC.Location = New System.Drawing.Point(16, 72)
        Me.rbStudNamePC.Name = "rbStudNamePC"
        Me.rbStudNamePC.Size = New System.Drawing.Size(370, 18)
        Me.rbStudNamePC.TabIndex = 14
        Me.rbStudNamePC.Text = "rbStudNamePC"
        '
        'rbStudNameLDAP
        '
        Me.rbStudNameLDAP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbStudNameLDAP.Location = New System.Drawing.Point(16, 96)
        Me.rbStudNameLDAP.Name = "rbStudNameLDAP"
        Me.rbStudNameLDAP.Size = New System.Drawing.Size(362, 16)
        Me.rbStudNameLDAP.TabIndex = 15
        Me.rbStudNameLDAP.Text = "rbStudNameLDAP"
        '
        'lblTutorsDirectory
        '
        Me.lblTutorsDirectory.BackColor = System.Drawing.Color.White
        Me.lblTutorsDirectory.Location = New System.Drawing.Point(22, 100)
        Me.lblTutorsDirectory.Name = "lblTutorsDirectory"
        Me.lblTutorsDirectory.Size = New System.Drawing.Size(59, 28)
        Me.lblTutorsDirectory.TabIndex = 25
        Me.lblTutorsDirectory.Text = "lblTutorsDirectory"
        '
        'lblTutorsDirCaption
        '
        Me.lblTutorsDirCaption.AutoSize = True
        Me.lblTutorsDirCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorsDirCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorsDirCaption.Location = New System.Drawing.Point(22, 72)
        Me.lblTutorsDirCaption.Name = "lblTutorsDirCaption"
        Me.lblTutorsDirCaption.Size = New System.Drawing.Size(115, 13)
        Me.lblTutorsDirCaption.TabIndex = 24
        Me.lblTutorsDirCaption.Text = "lblTutorsDirCaption"
        Me.lblTutorsDirCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServer
        '
        Me.lblServer.BackColor = System.Drawing.Color.White
        Me.lblServer.Location = New System.Drawing.Point(GAP_X, 152)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(292, 16)
        Me.lblServer.TabIndex = 12
        Me.lblServer.Text = "lblServer"
        '
        'lblServerCaption
        '
        Me.lblServerCaption.AutoSize = True
        Me.lblServerCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblServerCaption.Location = New System.Drawing.Point(24, 134)
        Me.lblServerCaption.Name = "lblServerCaption"
        Me.lblServerCaption.Size = New System.Drawing.Size(84, 13)
        Me.lblServerCaption.TabIndex = 11
        Me.lblServerCaption.Text = "lblServerCaption"
        '
        'chkLoginRequest
        '
        Me.chkLoginRequest.Location = New System.Drawing.Point(GAP_X, 36)
        Me.chkLoginRequest.Name = "chkLoginRequest"
        Me.chkLoginRequest.Size = New System.Drawing.Size(326, 18)
        Me.chkLoginRequest.TabIndex = 3
        Me.chkLoginRequest.Text = "chkLoginRequest"
        '
        'pnlSettings
        '
        Me.pnlSettings.AutoScroll = True
        Me.pnlSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSettings.Controls.Add(Me.pnlExpandCollapse)
        Me.pnlSettings.Controls.Add(Me.pnlActivity)
        Me.pnlSettings.Controls.Add(Me.pnlView)
        Me.pnlSettings.Controls.Add(Me.pnlScreenTransfer)
        Me.pnlSettings.Controls.Add(Me.pnlInternet)
        Me.pnlSettings.Controls.Add(Me.pnlAudio)
        Me.pnlSettings.Controls.Add(Me.pnlFolders)
        Me.pnlSettings.Controls.Add(Me.pnlAutoscan)
        Me.pnlSettings.Controls.Add(Me.pnlThumbNail)
        Me.pnlSettings.Controls.Add(Me.pnlWlan)
        Me.pnlSettings.Controls.Add(Me.pnlTTS)
        Me.pnlSettings.Location = New System.Drawing.Point(114, 1)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(761, 546)
        Me.pnlSettings.TabIndex = GAP_Y
        Me.pnlSettings.Visible = False
        '
        'pnlExpandCollapse
        '
        Me.pnlExpandCollapse.Controls.Add(Me.picCollapseAll)
        Me.pnlExpandCollapse.Controls.Add(Me.picExpandAll)
        Me.pnlExpandCollapse.Location = New System.Drawing.Point(GAP_Y, 0)
        Me.pnlExpandCollapse.Name = "pnlExpandCollapse"
        Me.pnlExpandCollapse.Size = New System.Drawing.Size(361, 36)
        Me.pnlExpandCollapse.TabIndex = 35
        '
        'picCollapseAll
        '
        Me.picCollapseAll.BackColor = System.Drawing.Color.Transparent
        Me.picCollapseAll.InitialImage = Nothing
        Me.picCollapseAll.Location = New System.Drawing.Point(28, GAP_Y)
        Me.picCollapseAll.Name = "picCollapseAll"
        Me.picCollapseAll.Size = New System.Drawing.Size(16, 16)
        Me.picCollapseAll.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCollapseAll.TabIndex = GAP_X
        Me.picCollapseAll.TabStop = False
        '
        'picExpandAll
        '
        Me.picExpandAll.BackColor = System.Drawing.Color.Transparent
        Me.picExpandAll.InitialImage = Nothing
        Me.picExpandAll.Location = New System.Drawing.Point(7, GAP_Y)
        Me.picExpandAll.Name = "picExpandAll"
        Me.picExpandAll.Size = New System.Drawing.Size(16, 16)
        Me.picExpandAll.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExpandAll.TabIndex = 19
        Me.picExpandAll.TabStop = False
        '
        'pnlActivity
        '
        Me.pnlActivity.Controls.Add(Me.lblSelectActivities)
        Me.pnlActivity.Controls.Add(Me.chkExamActivity)
        Me.pnlActivity.Controls.Add(Me.chkPronunciationActivity)
        Me.pnlActivity.Controls.Add(Me.chkVocabularyTest)
        Me.pnlActivity.Controls.Add(Me.chkTutoring)
        Me.pnlActivity.Controls.Add(Me.chkTelephone)
        Me.pnlActivity.Controls.Add(Me.chkRoundTable)
        Me.pnlActivity.Controls.Add(Me.chkReadingPractice)
        Me.pnlActivity.Controls.Add(Me.chkModelImitation)
        Me.pnlActivity.Controls.Add(Me.chkListeningComprehension)
        Me.pnlActivity.Controls.Add(Me.chkDiscussion)
        Me.pnlActivity.Controls.Add(Me.chkContentExercise)
        Me.pnlActivity.Controls.Add(Me.chkVideoPairing)
        Me.pnlActivity.Controls.Add(Me.chkTEM8)
        Me.pnlActivity.Controls.Add(Me.chkTEM4)
        Me.pnlActivity.Controls.Add(Me.chkViewAPExam)
        Me.pnlActivity.Controls.Add(Me.chkInterpretingSTSActivity)
        Me.pnlActivity.Controls.Add(Me.lblActivity)
        Me.pnlActivity.Controls.Add(Me.chkTutoringMinimized)
        Me.pnlActivity.Location = New System.Drawing.Point(3, 43)
        Me.pnlActivity.Name = "pnlActivity"
        Me.pnlActivity.Size = New System.Drawing.Size(328, 57)
        Me.pnlActivity.TabIndex = 34
        '
        'chkInterpretingSTSActivity
        '
        Me.chkInterpretingSTSActivity.BackColor = System.Drawing.Color.Transparent
        Me.chkInterpretingSTSActivity.Location = New System.Drawing.Point(0, 0)
        Me.chkInterpretingSTSActivity.Name = "chkInterpretingSTSActivity"
        Me.chkInterpretingSTSActivity.Size = New System.Drawing.Size(202, 18)
        Me.chkInterpretingSTSActivity.TabIndex = 25
        Me.chkInterpretingSTSActivity.Text = "chkInterpretingSTSActivity"
        Me.chkInterpretingSTSActivity.UseVisualStyleBackColor = False
        Me.chkInterpretingSTSActivity.Visible = False
        '
        'chkExamActivity
        '
        Me.chkExamActivity.BackColor = System.Drawing.Color.Transparent
        Me.chkExamActivity.Location = New System.Drawing.Point(48, 48)
        Me.chkExamActivity.Name = "chkExamActivity"
        Me.chkExamActivity.Size = New System.Drawing.Size(202, 18)
        Me.chkExamActivity.TabIndex = 24
        Me.chkExamActivity.Text = "chkExamActivity"
        Me.chkExamActivity.UseVisualStyleBackColor = False
        Me.chkExamActivity.Visible = False
        '
        'chkPronunciationActivity
        '
        Me.chkPronunciationActivity.BackColor = System.Drawing.Color.Transparent
        Me.chkPronunciationActivity.Location = New System.Drawing.Point(40, 40)
        Me.chkPronunciationActivity.Name = "chkPronunciationActivity"
        Me.chkPronunciationActivity.Size = New System.Drawing.Size(202, 18)
        Me.chkPronunciationActivity.TabIndex = 23
        Me.chkPronunciationActivity.Text = "chkViewPronunciationActivity"
        Me.chkPronunciationActivity.UseVisualStyleBackColor = False
        Me.chkPronunciationActivity.Visible = False
        '
        'chkVocabularyTest
        '
        Me.chkVocabularyTest.BackColor = System.Drawing.Color.Transparent
        Me.chkVocabularyTest.Location = New System.Drawing.Point(32, 32)
        Me.chkVocabularyTest.Name = "chkVocabularyTest"
        Me.chkVocabularyTest.Size = New System.Drawing.Size(202, 18)
        Me.chkVocabularyTest.TabIndex = 22
        Me.chkVocabularyTest.Text = "chkVocabularyTest"
        Me.chkVocabularyTest.UseVisualStyleBackColor = False
        Me.chkVocabularyTest.Visible = False
        '
        'chkTutoring
        '
        Me.chkTutoring.BackColor = System.Drawing.Color.Transparent
        Me.chkTutoring.Location = New System.Drawing.Point(16, 16)
        Me.chkTutoring.Name = "chkTutoring"
        Me.chkTutoring.Size = New System.Drawing.Size(202, 18)
        Me.chkTutoring.TabIndex = GAP_X
        Me.chkTutoring.Text = "chkTutoring"
        Me.chkTutoring.UseVisualStyleBackColor = False
        Me.chkTutoring.Visible = False
        '
        'chkTelephone
        '
        Me.chkTelephone.BackColor = System.Drawing.Color.Transparent
        Me.chkTelephone.Location = New System.Drawing.Point(8, 8)
        Me.chkTelephone.Name = "chkTelephone"
        Me.chkTelephone.Size = New System.Drawing.Size(202, 18)
        Me.chkTelephone.TabIndex = 19
        Me.chkTelephone.Text = "chkTelephone"
        Me.chkTelephone.UseVisualStyleBackColor = False
        Me.chkTelephone.Visible = False
        '
        'chkRoundTable
        '
        Me.chkRoundTable.BackColor = System.Drawing.Color.Transparent
        Me.chkRoundTable.Location = New System.Drawing.Point(32, 11)
        Me.chkRoundTable.Name = "chkRoundTable"
        Me.chkRoundTable.Size = New System.Drawing.Size(202, 18)
        Me.chkRoundTable.TabIndex = 18
        Me.chkRoundTable.Text = "chkRoundTable"
        Me.chkRoundTable.UseVisualStyleBackColor = False
        Me.chkRoundTable.Visible = False
        '
        'chkReadingPractice
        '
        Me.chkReadingPractice.BackColor = System.Drawing.Color.Transparent
        Me.chkReadingPractice.Location = New System.Drawing.Point(0, 0)
        Me.chkReadingPractice.Name = "chkReadingPractice"
        Me.chkReadingPractice.Size = New System.Drawing.Size(202, 18)
        Me.chkReadingPractice.TabIndex = 17
        Me.chkReadingPractice.Text = "chkReadingPractice"
        Me.chkReadingPractice.UseVisualStyleBackColor = False
        Me.chkReadingPractice.Visible = False
        '
        'chkModelImitation
        '
        Me.chkModelImitation.BackColor = System.Drawing.Color.Transparent
        Me.chkModelImitation.Location = New System.Drawing.Point(87, 43)
        Me.chkModelImitation.Name = "chkModelImitation"
        Me.chkModelImitation.Size = New System.Drawing.Size(202, 18)
        Me.chkModelImitation.TabIndex = 16
        Me.chkModelImitation.Text = "chkModelImitation"
        Me.chkModelImitation.UseVisualStyleBackColor = False
        Me.chkModelImitation.Visible = False
        '
        'chkListeningComprehension
        '
        Me.chkListeningComprehension.BackColor = System.Drawing.Color.Transparent
        Me.chkListeningComprehension.Location = New System.Drawing.Point(79, 35)
        Me.chkListeningComprehension.Name = "chkListeningComprehension"
        Me.chkListeningComprehension.Size = New System.Drawing.Size(202, 18)
        Me.chkListeningComprehension.TabIndex = 15
        Me.chkListeningComprehension.Text = "chkListeningComprehension"
        Me.chkListeningComprehension.UseVisualStyleBackColor = False
        Me.chkListeningComprehension.Visible = False
        '
        'chkDiscussion
        '
        Me.chkDiscussion.BackColor = System.Drawing.Color.Transparent
        Me.chkDiscussion.Location = New System.Drawing.Point(71, 27)
        Me.chkDiscussion.Name = "chkDiscussion"
        Me.chkDiscussion.Size = New System.Drawing.Size(202, 18)
        Me.chkDiscussion.TabIndex = 14
        Me.chkDiscussion.Text = "chkDiscussion"
        Me.chkDiscussion.UseVisualStyleBackColor = False
        Me.chkDiscussion.Visible = False
        '
        'chkContentExercise
        '
        Me.chkContentExercise.BackColor = System.Drawing.Color.Transparent
        Me.chkContentExercise.Location = New System.Drawing.Point(63, 19)
        Me.chkContentExercise.Name = "chkContentExercise"
        Me.chkContentExercise.Size = New System.Drawing.Size(202, 18)
        Me.chkContentExercise.TabIndex = 13
        Me.chkContentExercise.Text = "chkContentExercise"
        Me.chkContentExercise.UseVisualStyleBackColor = False
        Me.chkContentExercise.Visible = False
        '
        'chkVideoPairing
        '
        Me.chkVideoPairing.BackColor = System.Drawing.Color.Transparent
        Me.chkVideoPairing.Location = New System.Drawing.Point(126, 11)
        Me.chkVideoPairing.Name = "chkVideoPairing"
        Me.chkVideoPairing.Size = New System.Drawing.Size(202, 18)
        Me.chkVideoPairing.TabIndex = 12
        Me.chkVideoPairing.Text = "chkVideoPairing"
        Me.chkVideoPairing.UseVisualStyleBackColor = False
        Me.chkVideoPairing.Visible = False
        '
        'chkTEM8
        '
        Me.chkTEM8.BackColor = System.Drawing.Color.Transparent
        Me.chkTEM8.Location = New System.Drawing.Point(63, 68)
        Me.chkTEM8.Name = "chkTEM8"
        Me.chkTEM8.Size = New System.Drawing.Size(202, 18)
        Me.chkTEM8.TabIndex = 11
        Me.chkTEM8.Text = "chkTEM8"
        Me.chkTEM8.UseVisualStyleBackColor = False
        Me.chkTEM8.Visible = False
        '
        'chkTEM4
        '
        Me.chkTEM4.BackColor = System.Drawing.Color.Transparent
        Me.chkTEM4.Location = New System.Drawing.Point(63, 46)
        Me.chkTEM4.Name = "chkTEM4"
        Me.chkTEM4.Size = New System.Drawing.Size(202, 18)
        Me.chkTEM4.TabIndex = GAP_Y
        Me.chkTEM4.Text = "chkTEM4"
        Me.chkTEM4.UseVisualStyleBackColor = False
        Me.chkTEM4.Visible = False
        '
        'chkViewAPExam
        '
        Me.chkViewAPExam.BackColor = System.Drawing.Color.Transparent
        Me.chkViewAPExam.Location = New System.Drawing.Point(64, GAP_X)
        Me.chkViewAPExam.Name = "chkViewAPExam"
        Me.chkViewAPExam.Size = New System.Drawing.Size(202, 18)
        Me.chkViewAPExam.TabIndex = 9
        Me.chkViewAPExam.Text = "chkViewAPExam"
        Me.chkViewAPExam.UseVisualStyleBackColor = False
        Me.chkViewAPExam.Visible = False
        '
        'lblActivity
        '
        Me.lblActivity.BackColor = System.Drawing.Color.Transparent
        Me.lblActivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivity.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblActivity.Name = "lblActivity"
        Me.lblActivity.Size = New System.Drawing.Size(62, 16)
        Me.lblActivity.TabIndex = 8
        Me.lblActivity.Text = "lblActivity"
        Me.lblActivity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkTutoringMinimized
        '
        Me.chkTutoringMinimized.BackColor = System.Drawing.Color.Transparent
        Me.chkTutoringMinimized.Location = New System.Drawing.Point(64, 89)
        Me.chkTutoringMinimized.Name = "chkTutoringMinimized"
        Me.chkTutoringMinimized.Size = New System.Drawing.Size(202, 18)
        Me.chkTutoringMinimized.TabIndex = 7
        Me.chkTutoringMinimized.Text = "chkTutoringMinimized"
        Me.chkTutoringMinimized.UseVisualStyleBackColor = False
        '
        'pnlView
        '
        Me.pnlView.Controls.Add(Me.lblView)
        Me.pnlView.Location = New System.Drawing.Point(403, 256)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.Size = New System.Drawing.Size(328, 62)
        Me.pnlView.TabIndex = 33
        '
        'lblView
        '
        Me.lblView.BackColor = System.Drawing.Color.Transparent
        Me.lblView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblView.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblView.Name = "lblView"
        Me.lblView.Size = New System.Drawing.Size(47, 16)
        Me.lblView.TabIndex = 8
        Me.lblView.Text = "lblView"
        Me.lblView.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlScreenTransfer
        '
        Me.pnlScreenTransfer.Controls.Add(Me.chkStayOnTop)
        Me.pnlScreenTransfer.Controls.Add(Me.chkFullScreen)
        Me.pnlScreenTransfer.Controls.Add(Me.lblScreenTransfer)
        Me.pnlScreenTransfer.Controls.Add(Me.chkOnTheAir)
        Me.pnlScreenTransfer.Location = New System.Drawing.Point(403, GAP_X)
        Me.pnlScreenTransfer.Name = "pnlScreenTransfer"
        Me.pnlScreenTransfer.Size = New System.Drawing.Size(339, 77)
        Me.pnlScreenTransfer.TabIndex = 32
        '
        'chkStayOnTop
        '
        Me.chkStayOnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStayOnTop.Location = New System.Drawing.Point(INDENT, 34)
        Me.chkStayOnTop.Name = "chkStayOnTop"
        Me.chkStayOnTop.Size = New System.Drawing.Size(285, 18)
        Me.chkStayOnTop.TabIndex = 32
        Me.chkStayOnTop.Text = "chkStayOnTop"
        '
        'chkFullScreen
        '
        Me.chkFullScreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFullScreen.Location = New System.Drawing.Point(24, 18)
        Me.chkFullScreen.Name = "chkFullScreen"
        Me.chkFullScreen.Size = New System.Drawing.Size(287, 18)
        Me.chkFullScreen.TabIndex = 31
        Me.chkFullScreen.Text = "chkFullScreen"
        '
        'lblScreenTransfer
        '
        Me.lblScreenTransfer.BackColor = System.Drawing.Color.Transparent
        Me.lblScreenTransfer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScreenTransfer.Location = New System.Drawing.Point(INDENT, 6)
        Me.lblScreenTransfer.Name = "lblScreenTransfer"
        Me.lblScreenTransfer.Size = New System.Drawing.Size(107, 16)
        Me.lblScreenTransfer.TabIndex = 30
        Me.lblScreenTransfer.Text = "lblScreenTransfer"
        Me.lblScreenTransfer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkOnTheAir
        '
        Me.chkOnTheAir.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnTheAir.Location = New System.Drawing.Point(24, 54)
        Me.chkOnTheAir.Name = "chkOnTheAir"
        Me.chkOnTheAir.Size = New System.Drawing.Size(304, 18)
        Me.chkOnTheAir.TabIndex = 29
        Me.chkOnTheAir.Text = "chkOnTheAir"
        '
        'pnlInternet
        '
        Me.pnlInternet.Controls.Add(Me.lnkInternetBrowser)
        Me.pnlInternet.Controls.Add(Me.chkBlockOtherBrowsers)
        Me.pnlInternet.Controls.Add(Me.lnkInternetBrowserEdit)
        Me.pnlInternet.Controls.Add(Me.chkInternet)
        Me.pnlInternet.Controls.Add(Me.lblInternet)
        Me.pnlInternet.Location = New System.Drawing.Point(7, 427)
        Me.pnlInternet.Name = "pnlInternet"
        Me.pnlInternet.Size = New System.Drawing.Size(374, 110)
        Me.pnlInternet.TabIndex = 12
        '
        'lnkInternetBrowser
        '
        Me.lnkInternetBrowser.AutoSize = True
        Me.lnkInternetBrowser.Location = New System.Drawing.Point(12, 72)
        Me.lnkInternetBrowser.Name = "lnkInternetBrowser"
        Me.lnkInternetBrowser.Size = New System.Drawing.Size(95, 13)
        Me.lnkInternetBrowser.TabIndex = 24
        Me.lnkInternetBrowser.TabStop = True
        Me.lnkInternetBrowser.Text = "lnkInternetBrowser"
        '
        'chkBlockOtherBrowsers
        '
        Me.chkBlockOtherBrowsers.BackColor = System.Drawing.Color.Transparent
        Me.chkBlockOtherBrowsers.Location = New System.Drawing.Point(24, 96)
        Me.chkBlockOtherBrowsers.Name = "chkBlockOtherBrowsers"
        Me.chkBlockOtherBrowsers.Size = New System.Drawing.Size(248, 18)
        Me.chkBlockOtherBrowsers.TabIndex = 22
        Me.chkBlockOtherBrowsers.Text = "chkBlockOtherBrowsers"
        Me.chkBlockOtherBrowsers.UseVisualStyleBackColor = False
        '
        'lnkInternetBrowserEdit
        '
        Me.lnkInternetBrowserEdit.AutoSize = True
        Me.lnkInternetBrowserEdit.Location = New System.Drawing.Point(128, 72)
        Me.lnkInternetBrowserEdit.Name = "lnkInternetBrowserEdit"
        Me.lnkInternetBrowserEdit.Size = New System.Drawing.Size(113, 13)
        Me.lnkInternetBrowserEdit.TabIndex = 21
        Me.lnkInternetBrowserEdit.TabStop = True
        Me.lnkInternetBrowserEdit.Text = "lnkInternetBrowserEdit"
        '
        'chkInternet
        '
        Me.chkInternet.BackColor = System.Drawing.Color.Transparent
        Me.chkInternet.Location = New System.Drawing.Point(24, 31)
        Me.chkInternet.Name = "chkInternet"
        Me.chkInternet.Size = New System.Drawing.Size(248, 18)
        Me.chkInternet.TabIndex = 19
        Me.chkInternet.Text = "chkInternet"
        Me.chkInternet.UseVisualStyleBackColor = False
        '
        'lblInternet
        '
        Me.lblInternet.BackColor = System.Drawing.Color.Transparent
        Me.lblInternet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInternet.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblInternet.Name = "lblInternet"
        Me.lblInternet.Size = New System.Drawing.Size(64, 16)
        Me.lblInternet.TabIndex = 8
        Me.lblInternet.Text = "lblInternet"
        Me.lblInternet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlAudio
        '
        Me.pnlAudio.Controls.Add(Me.chkMediaFileTransferMode)
        Me.pnlAudio.Controls.Add(Me.chkDisableAudios)
        Me.pnlAudio.Controls.Add(Me.lnkTutorPlayerEdit)
        Me.pnlAudio.Controls.Add(Me.lnkTutorPlayer)
        Me.pnlAudio.Controls.Add(Me.pnlMonitorLine)
        Me.pnlAudio.Controls.Add(Me.lblAudio)
        Me.pnlAudio.Controls.Add(Me.chkVADCustomSettingsEnabled)
        Me.pnlAudio.Controls.Add(Me.lblVADEnabled)
        Me.pnlAudio.Controls.Add(Me.rbVADOn)
        Me.pnlAudio.Controls.Add(Me.rbVADOff)
        Me.pnlAudio.Controls.Add(Me.tbVADSensitivity)
        Me.pnlAudio.Controls.Add(Me.lblVADSensitivity)
        Me.pnlAudio.Location = New System.Drawing.Point(3, 106)
        Me.pnlAudio.Name = "pnlAudio"
        Me.pnlAudio.Size = New System.Drawing.Size(378, 144)
        Me.pnlAudio.TabIndex = 11
        '
        'chkMediaFileTransferMode
        '
        Me.chkMediaFileTransferMode.BackColor = System.Drawing.Color.Transparent
        Me.chkMediaFileTransferMode.Location = New System.Drawing.Point(32, 120)
        Me.chkMediaFileTransferMode.Name = "chkMediaFileTransferMode"
        Me.chkMediaFileTransferMode.Size = New System.Drawing.Size(248, 18)
        Me.chkMediaFileTransferMode.TabIndex = 18
        Me.chkMediaFileTransferMode.Text = "chkMediaFileTransferMode"
        Me.chkMediaFileTransferMode.UseVisualStyleBackColor = False
        '
        'chkDisableAudios
        '
        Me.chkDisableAudios.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableAudios.Location = New System.Drawing.Point(64, 8)
        Me.chkDisableAudios.Name = "chkDisableAudios"
        Me.chkDisableAudios.Size = New System.Drawing.Size(248, 18)
        Me.chkDisableAudios.TabIndex = 17
        Me.chkDisableAudios.Text = "chkDisableAudios"
        Me.chkDisableAudios.UseVisualStyleBackColor = False
        Me.chkDisableAudios.Visible = False
        '
        'lnkTutorPlayerEdit
        '
        Me.lnkTutorPlayerEdit.AutoSize = True
        Me.lnkTutorPlayerEdit.Location = New System.Drawing.Point(176, 96)
        Me.lnkTutorPlayerEdit.Name = "lnkTutorPlayerEdit"
        Me.lnkTutorPlayerEdit.Size = New System.Drawing.Size(93, 13)
        Me.lnkTutorPlayerEdit.TabIndex = 15
        Me.lnkTutorPlayerEdit.TabStop = True
        Me.lnkTutorPlayerEdit.Text = "lnkTutorPlayerEdit"
        '
        'lnkTutorPlayer
        '
        Me.lnkTutorPlayer.AutoSize = True
        Me.lnkTutorPlayer.Location = New System.Drawing.Point(32, 96)
        Me.lnkTutorPlayer.Name = "lnkTutorPlayer"
        Me.lnkTutorPlayer.Size = New System.Drawing.Size(75, 13)
        Me.lnkTutorPlayer.TabIndex = 14
        Me.lnkTutorPlayer.TabStop = True
        Me.lnkTutorPlayer.Text = "lnkTutorPlayer"
        '
        'pnlMonitorLine
        '
        Me.pnlMonitorLine.Controls.Add(Me.lblMonitorLine)
        Me.pnlMonitorLine.Controls.Add(Me.rbMicroPhone)
        Me.pnlMonitorLine.Controls.Add(Me.rbStereoMix)
        Me.pnlMonitorLine.Location = New System.Drawing.Point(36, 96)
        Me.pnlMonitorLine.Name = "pnlMonitorLine"
        Me.pnlMonitorLine.Size = New System.Drawing.Size(272, 80)
        Me.pnlMonitorLine.TabIndex = 11
        Me.pnlMonitorLine.Text = "pnlMonitorLine"
        '
        'lblMonitorLine
        '
        Me.lblMonitorLine.Location = New System.Drawing.Point(0, 0)
        Me.lblMonitorLine.Name = "lblMonitorLine"
        Me.lblMonitorLine.Size = New System.Drawing.Size(272, 16)
        Me.lblMonitorLine.TabIndex = 11
        Me.lblMonitorLine.Text = "lblMonitorLine"
        '
        'rbMicroPhone
        '
        Me.rbMicroPhone.Location = New System.Drawing.Point(0, GAP_X)
        Me.rbMicroPhone.Name = "rbMicroPhone"
        Me.rbMicroPhone.Size = New System.Drawing.Size(272, 16)
        Me.rbMicroPhone.TabIndex = 11
        Me.rbMicroPhone.Text = "rbMicroPhone"
        '
        'rbStereoMix
        '
        Me.rbStereoMix.Checked = True
        Me.rbStereoMix.Location = New System.Drawing.Point(0, 40)
        Me.rbStereoMix.Name = "rbStereoMix"
        Me.rbStereoMix.Size = New System.Drawing.Size(272, 16)
        Me.rbStereoMix.TabIndex = GAP_Y
        Me.rbStereoMix.TabStop = True
        Me.rbStereoMix.Text = "rbStereoMix"
        '
        'lblAudio
        '
        Me.lblAudio.BackColor = System.Drawing.Color.Transparent
        Me.lblAudio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudio.Location = New System.Drawing.Point(0, 6)
        Me.lblAudio.Name = "lblAudio"
        Me.lblAudio.Size = New System.Drawing.Size(52, 16)
        Me.lblAudio.TabIndex = 8
        Me.lblAudio.Text = "lblAudio"
        Me.lblAudio.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkVADCustomSettingsEnabled
        '
        Me.chkVADCustomSettingsEnabled.Location = New System.Drawing.Point(0, 0)
        Me.chkVADCustomSettingsEnabled.Name = "chkVADCustomSettingsEnabled"
        Me.chkVADCustomSettingsEnabled.Size = New System.Drawing.Size(104, 24)
        Me.chkVADCustomSettingsEnabled.TabIndex = 19
        '
        'lblVADEnabled
        '
        Me.lblVADEnabled.Location = New System.Drawing.Point(0, 0)
        Me.lblVADEnabled.Name = "lblVADEnabled"
        Me.lblVADEnabled.Size = New System.Drawing.Size(100, 23)
        Me.lblVADEnabled.TabIndex = GAP_X
        '
        'rbVADOn
        '
        Me.rbVADOn.Location = New System.Drawing.Point(0, 0)
        Me.rbVADOn.Name = "rbVADOn"
        Me.rbVADOn.Size = New System.Drawing.Size(104, 24)
        Me.rbVADOn.TabIndex = 21
        '
        'rbVADOff
        '
        Me.rbVADOff.Location = New System.Drawing.Point(0, 0)
        Me.rbVADOff.Name = "rbVADOff"
        Me.rbVADOff.Size = New System.Drawing.Size(104, 24)
        Me.rbVADOff.TabIndex = 22
        '
        'tbVADSensitivity
        '
        Me.tbVADSensitivity.Location = New System.Drawing.Point(0, 0)
        Me.tbVADSensitivity.Name = "tbVADSensitivity"
        Me.tbVADSensitivity.Size = New System.Drawing.Size(104, 42)
        Me.tbVADSensitivity.TabIndex = 23
        '
        'lblVADSensitivity
        '
        Me.lblVADSensitivity.Location = New System.Drawing.Point(0, 0)
        Me.lblVADSensitivity.Name = "lblVADSensitivity"
        Me.lblVADSensitivity.Size = New System.Drawing.Size(100, 23)
        Me.lblVADSensitivity.TabIndex = 24
        '
        'pnlFolders
        '
        Me.pnlFolders.Controls.Add(Me.lblDefCollType)
        Me.pnlFolders.Controls.Add(Me.rbVMA)
        Me.pnlFolders.Controls.Add(Me.rbMff)
        Me.pnlFolders.Controls.Add(Me.rbWav)
        Me.pnlFolders.Controls.Add(Me.rbMP3)
        Me.pnlFolders.Controls.Add(Me.chkFileLaunchMode)
        Me.pnlFolders.Controls.Add(Me.chkFileAlwaysShare)
        Me.pnlFolders.Controls.Add(Me.chkCollectSplitChannels)
        Me.pnlFolders.Controls.Add(Me.lnkStudUpdPathEdit)
        Me.pnlFolders.Controls.Add(Me.lnkStudentUpdatePath)
        Me.pnlFolders.Controls.Add(Me.lblFolders)
        Me.pnlFolders.Location = New System.Drawing.Point(4, 327)
        Me.pnlFolders.Name = "pnlFolders"
        Me.pnlFolders.Size = New System.Drawing.Size(376, 170)
        Me.pnlFolders.TabIndex = GAP_Y
        '
        'lblDefCollType
        '
        Me.lblDefCollType.Location = New System.Drawing.Point(31, 118)
        Me.lblDefCollType.Name = "lblDefCollType"
        Me.lblDefCollType.Size = New System.Drawing.Size(83, 13)
        Me.lblDefCollType.TabIndex = 24
        Me.lblDefCollType.Text = "lblDefCollType"
        '
        'rbVMA
        '
        Me.rbVMA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbVMA.Location = New System.Drawing.Point(247, 134)
        Me.rbVMA.Name = "rbVMA"
        Me.rbVMA.Size = New System.Drawing.Size(64, 16)
        Me.rbVMA.TabIndex = 23
        Me.rbVMA.Text = "rbVMA"
        '
        'rbMff
        '
        Me.rbMff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMff.Location = New System.Drawing.Point(31, 134)
        Me.rbMff.Name = "rbMff"
        Me.rbMff.Size = New System.Drawing.Size(64, 16)
        Me.rbMff.TabIndex = 22
        Me.rbMff.Text = "rbMff"
        '
        'rbWav
        '
        Me.rbWav.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbWav.Location = New System.Drawing.Point(103, 134)
        Me.rbWav.Name = "rbWav"
        Me.rbWav.Size = New System.Drawing.Size(64, 16)
        Me.rbWav.TabIndex = 21
        Me.rbWav.Text = "rbWav"
        '
        'rbMP3
        '
        Me.rbMP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMP3.Location = New System.Drawing.Point(175, 134)
        Me.rbMP3.Name = "rbMP3"
        Me.rbMP3.Size = New System.Drawing.Size(64, 16)
        Me.rbMP3.TabIndex = GAP_X
        Me.rbMP3.Text = "rbMP3"
        '
        'chkCollectSplitChannels
        '
        Me.chkCollectSplitChannels.BackColor = System.Drawing.Color.Transparent
        Me.chkCollectSplitChannels.Location = New System.Drawing.Point(33, 40)
        Me.chkCollectSplitChannels.Name = "chkCollectSplitChannels"
        Me.chkCollectSplitChannels.Size = New System.Drawing.Size(288, 18)
        Me.chkCollectSplitChannels.TabIndex = 19
        Me.chkCollectSplitChannels.Text = "chkCollectSplitChannels"
        Me.chkCollectSplitChannels.UseVisualStyleBackColor = False
        '
        'chkFileLaunchMode
        '
        Me.chkFileLaunchMode.BackColor = System.Drawing.Color.Transparent
        Me.chkFileLaunchMode.Location = New System.Drawing.Point(33, 92)
        Me.chkFileLaunchMode.Name = "chkFileLaunchMode"
        Me.chkFileLaunchMode.Size = New System.Drawing.Size(248, 18)
        Me.chkFileLaunchMode.TabIndex = 19
        Me.chkFileLaunchMode.Text = "chkFileLaunchMode"
        Me.chkFileLaunchMode.UseVisualStyleBackColor = False
        '
        'chkFileAlwaysShare
        '
        Me.chkFileAlwaysShare.BackColor = System.Drawing.Color.Transparent
        Me.chkFileAlwaysShare.Location = New System.Drawing.Point(33, 66)
        Me.chkFileAlwaysShare.Name = "chkFileAlwaysShare"
        Me.chkFileAlwaysShare.Size = New System.Drawing.Size(248, 18)
        Me.chkFileAlwaysShare.TabIndex = 19
        Me.chkFileAlwaysShare.Text = "chkFileAlwaysShare"
        Me.chkFileAlwaysShare.UseVisualStyleBackColor = False
        '
        'lnkStudUpdPathEdit
        '
        Me.lnkStudUpdPathEdit.AutoSize = True
        Me.lnkStudUpdPathEdit.Location = New System.Drawing.Point(168, 24)
        Me.lnkStudUpdPathEdit.Name = "lnkStudUpdPathEdit"
        Me.lnkStudUpdPathEdit.Size = New System.Drawing.Size(103, 13)
        Me.lnkStudUpdPathEdit.TabIndex = 14
        Me.lnkStudUpdPathEdit.TabStop = True
        Me.lnkStudUpdPathEdit.Text = "lnkStudUpdPathEdit"
        '
        'lnkStudentUpdatePath
        '
        Me.lnkStudentUpdatePath.AutoSize = True
        Me.lnkStudentUpdatePath.Location = New System.Drawing.Point(32, 24)
        Me.lnkStudentUpdatePath.Name = "lnkStudentUpdatePath"
        Me.lnkStudentUpdatePath.Size = New System.Drawing.Size(115, 13)
        Me.lnkStudentUpdatePath.TabIndex = 13
        Me.lnkStudentUpdatePath.TabStop = True
        Me.lnkStudentUpdatePath.Text = "lnkStudentUpdatePath"
        '
        'lblFolders
        '
        Me.lblFolders.BackColor = System.Drawing.Color.Transparent
        Me.lblFolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolders.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblFolders.Name = "lblFolders"
        Me.lblFolders.Size = New System.Drawing.Size(61, 16)
        Me.lblFolders.TabIndex = 8
        Me.lblFolders.Text = "lblFolders"
        Me.lblFolders.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlAutoscan
        '
        Me.pnlAutoscan.Controls.Add(Me.lnkAutoscanPeriod)
        Me.pnlAutoscan.Controls.Add(Me.lnkAutoscanScanOrder)
        Me.pnlAutoscan.Controls.Add(Me.lblAutoScan)
        Me.pnlAutoscan.Location = New System.Drawing.Point(4, 256)
        Me.pnlAutoscan.Name = "pnlAutoscan"
        Me.pnlAutoscan.Size = New System.Drawing.Size(378, 71)
        Me.pnlAutoscan.TabIndex = 9
        '
        'lnkAutoscanPeriod
        '
        Me.lnkAutoscanPeriod.AutoSize = True
        Me.lnkAutoscanPeriod.Location = New System.Drawing.Point(38, 43)
        Me.lnkAutoscanPeriod.Name = "lnkAutoscanPeriod"
        Me.lnkAutoscanPeriod.Size = New System.Drawing.Size(96, 13)
        Me.lnkAutoscanPeriod.TabIndex = 11
        Me.lnkAutoscanPeriod.TabStop = True
        Me.lnkAutoscanPeriod.Text = "lnkAutoscanPeriod"
        '
        'lnkAutoscanScanOrder
        '
        Me.lnkAutoscanScanOrder.AutoSize = True
        Me.lnkAutoscanScanOrder.Location = New System.Drawing.Point(38, 19)
        Me.lnkAutoscanScanOrder.Name = "lnkAutoscanScanOrder"
        Me.lnkAutoscanScanOrder.Size = New System.Drawing.Size(117, 13)
        Me.lnkAutoscanScanOrder.TabIndex = GAP_Y
        Me.lnkAutoscanScanOrder.TabStop = True
        Me.lnkAutoscanScanOrder.Text = "lnkAutoscanScanOrder"
        '
        'lblAutoScan
        '
        Me.lblAutoScan.BackColor = System.Drawing.Color.Transparent
        Me.lblAutoScan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAutoScan.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblAutoScan.Name = "lblAutoScan"
        Me.lblAutoScan.Size = New System.Drawing.Size(75, 16)
        Me.lblAutoScan.TabIndex = 8
        Me.lblAutoScan.Text = "lblAutoScan"
        Me.lblAutoScan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlThumbNail
        '
        Me.pnlThumbNail.Controls.Add(Me.lnkSnapshotInterval)
        Me.pnlThumbNail.Controls.Add(Me.lnkThumbNailInterval)
        Me.pnlThumbNail.Controls.Add(Me.lblThumbNail)
        Me.pnlThumbNail.Location = New System.Drawing.Point(403, 105)
        Me.pnlThumbNail.Name = "pnlThumbNail"
        Me.pnlThumbNail.Size = New System.Drawing.Size(353, 145)
        Me.pnlThumbNail.TabIndex = 8
        '
        'lnkSnapshotInterval
        '
        Me.lnkSnapshotInterval.AutoSize = True
        Me.lnkSnapshotInterval.Location = New System.Drawing.Point(46, 116)
        Me.lnkSnapshotInterval.Name = "lnkSnapshotInterval"
        Me.lnkSnapshotInterval.Size = New System.Drawing.Size(101, 13)
        Me.lnkSnapshotInterval.TabIndex = GAP_Y
        Me.lnkSnapshotInterval.TabStop = True
        Me.lnkSnapshotInterval.Text = "lnkSnapshotInterval"
        '
        'lnkThumbNailInterval
        '
        Me.lnkThumbNailInterval.AutoSize = True
        Me.lnkThumbNailInterval.Location = New System.Drawing.Point(40, 24)
        Me.lnkThumbNailInterval.Name = "lnkThumbNailInterval"
        Me.lnkThumbNailInterval.Size = New System.Drawing.Size(107, 13)
        Me.lnkThumbNailInterval.TabIndex = 9
        Me.lnkThumbNailInterval.TabStop = True
        Me.lnkThumbNailInterval.Text = "lnkThumbNailInterval"
        '
        'lblThumbNail
        '
        Me.lblThumbNail.BackColor = System.Drawing.Color.Transparent
        Me.lblThumbNail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThumbNail.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblThumbNail.Name = "lblThumbNail"
        Me.lblThumbNail.Size = New System.Drawing.Size(80, 16)
        Me.lblThumbNail.TabIndex = 8
        Me.lblThumbNail.Text = "lblThumbNail"
        Me.lblThumbNail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlWlan
        '
        Me.pnlWlan.Controls.Add(Me.lblLANConntype)
        Me.pnlWlan.Controls.Add(Me.rbMultipoint)
        Me.pnlWlan.Controls.Add(Me.rbWLANFast)
        Me.pnlWlan.Controls.Add(Me.rbWLANSlow)
        Me.pnlWlan.Controls.Add(Me.rbLAN)
        Me.pnlWlan.Controls.Add(Me.lblWlan)
        Me.pnlWlan.Controls.Add(Me.chkUnicast)
        Me.pnlWlan.Controls.Add(Me.chkDisableScreenTransfer)
        Me.pnlWlan.Location = New System.Drawing.Point(403, 330)
        Me.pnlWlan.Name = "pnlWlan"
        Me.pnlWlan.Size = New System.Drawing.Size(328, 139)
        Me.pnlWlan.TabIndex = 7
        '
        'lblLANConntype
        '
        Me.lblLANConntype.AutoSize = True
        Me.lblLANConntype.Location = New System.Drawing.Point(67, 54)
        Me.lblLANConntype.Name = "lblLANConntype"
        Me.lblLANConntype.Size = New System.Drawing.Size(83, 13)
        Me.lblLANConntype.TabIndex = 13
        Me.lblLANConntype.Text = "lblLANConntype"
        '
        'rbMultipoint
        '
        Me.rbMultipoint.AutoSize = True
        Me.rbMultipoint.Location = New System.Drawing.Point(64, 112)
        Me.rbMultipoint.Name = "rbMultipoint"
        Me.rbMultipoint.Size = New System.Drawing.Size(79, 17)
        Me.rbMultipoint.TabIndex = 12
        Me.rbMultipoint.TabStop = True
        Me.rbMultipoint.Text = "rbMultipoint"
        Me.rbMultipoint.UseVisualStyleBackColor = True
        '
        'rbWLANFast
        '
        Me.rbWLANFast.AutoSize = True
        Me.rbWLANFast.Location = New System.Drawing.Point(64, 112)
        Me.rbWLANFast.Name = "rbWLANFast"
        Me.rbWLANFast.Size = New System.Drawing.Size(86, 17)
        Me.rbWLANFast.TabIndex = 11
        Me.rbWLANFast.TabStop = True
        Me.rbWLANFast.Text = "rbWLANFast"
        Me.rbWLANFast.UseVisualStyleBackColor = True
        '
        'rbWLANSlow
        '
        Me.rbWLANSlow.AutoSize = True
        Me.rbWLANSlow.Location = New System.Drawing.Point(65, 94)
        Me.rbWLANSlow.Name = "rbWLANSlow"
        Me.rbWLANSlow.Size = New System.Drawing.Size(89, 17)
        Me.rbWLANSlow.TabIndex = GAP_Y
        Me.rbWLANSlow.TabStop = True
        Me.rbWLANSlow.Text = "rbWLANSlow"
        Me.rbWLANSlow.UseVisualStyleBackColor = True
        '
        'rbLAN
        '
        Me.rbLAN.AutoSize = True
        Me.rbLAN.Location = New System.Drawing.Point(66, 75)
        Me.rbLAN.Name = "rbLAN"
        Me.rbLAN.Size = New System.Drawing.Size(55, 17)
        Me.rbLAN.TabIndex = 9
        Me.rbLAN.TabStop = True
        Me.rbLAN.Text = "rbLAN"
        Me.rbLAN.UseVisualStyleBackColor = True
        '
        'chkUnicast
        '
        Me.chkUnicast.AutoSize = True
        Me.chkUnicast.Location = New System.Drawing.Point(65, 130)
        Me.chkUnicast.Name = "chkUnicast"
        Me.chkUnicast.Size = New System.Drawing.Size(89, 17)
        Me.chkUnicast.TabIndex = GAP_Y
        Me.chkUnicast.TabStop = True
        Me.chkUnicast.Text = "chkUnicast"
        Me.chkUnicast.UseVisualStyleBackColor = True
        '
        'lblWlan
        '
        Me.lblWlan.BackColor = System.Drawing.Color.Transparent
        Me.lblWlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWlan.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblWlan.Name = "lblWlan"
        Me.lblWlan.Size = New System.Drawing.Size(49, 16)
        Me.lblWlan.TabIndex = 8
        Me.lblWlan.Text = "lblWlan"
        Me.lblWlan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkDisableScreenTransfer
        '
        Me.chkDisableScreenTransfer.BackColor = System.Drawing.Color.Transparent
        Me.chkDisableScreenTransfer.Location = New System.Drawing.Point(66, INDENT)
        Me.chkDisableScreenTransfer.Name = "chkDisableScreenTransfer"
        Me.chkDisableScreenTransfer.Size = New System.Drawing.Size(108, 18)
        Me.chkDisableScreenTransfer.TabIndex = 7
        Me.chkDisableScreenTransfer.Text = "chkDisableScreenTransfer"
        Me.chkDisableScreenTransfer.UseVisualStyleBackColor = False
        '
        'pnlTTS
        '
        Me.pnlTTS.Controls.Add(Me.lblTTS)
        Me.pnlTTS.Controls.Add(Me.lblVoices)
        Me.pnlTTS.Controls.Add(Me.cboVoices)
        Me.pnlTTS.Controls.Add(Me.lblPlaybackRate)
        Me.pnlTTS.Controls.Add(Me.tbPlaybackRate)
        Me.pnlTTS.Controls.Add(Me.chkTTSBookmarks)
        Me.pnlTTS.Controls.Add(Me.chkTTSSubtitles)
        Me.pnlTTS.Controls.Add(Me.chkTTSBeep)
        Me.pnlTTS.Controls.Add(Me.chkTTSSilence)
        Me.pnlTTS.Controls.Add(Me.tbSilenceRatio)
        Me.pnlTTS.Controls.Add(Me.lblRateFaster)
        Me.pnlTTS.Controls.Add(Me.lblRateSlower)
        Me.pnlTTS.Controls.Add(Me.lblRateDefault)
        Me.pnlTTS.Controls.Add(Me.PanelRateTBDefault)
        Me.pnlTTS.Controls.Add(Me.PanelSilenceTBDefault)
        Me.pnlTTS.Controls.Add(Me.lblSilenceDefault)
        Me.pnlTTS.Controls.Add(Me.lblSilenceMax)
        Me.pnlTTS.Controls.Add(Me.lblSilenceMin)
        Me.pnlTTS.Location = New System.Drawing.Point(403, 330)
        Me.pnlTTS.Name = "pnlTTS"
        Me.pnlTTS.Size = New System.Drawing.Size(328, 239)
        Me.pnlTTS.TabIndex = 7
        '
        'lblTTS
        '
        Me.lblTTS.BackColor = System.Drawing.Color.Transparent
        Me.lblTTS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTTS.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.lblTTS.Name = "lblTTS"
        Me.lblTTS.Size = New System.Drawing.Size(49, 16)
        Me.lblTTS.TabIndex = 8
        Me.lblTTS.Text = "lblTTS"
        Me.lblTTS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVoices
        '
        Me.lblVoices.Location = New System.Drawing.Point(24, 40)
        Me.lblVoices.Name = "lblVoices"
        Me.lblVoices.Size = New System.Drawing.Size(214, 21)
        Me.lblVoices.TabIndex = 29
        Me.lblVoices.Text = "lblVoices"
        Me.lblVoices.Visible = False
        '
        'cboVoices
        '
        Me.cboVoices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVoices.Location = New System.Drawing.Point(24, 40)
        Me.cboVoices.Name = "cboVoices"
        Me.cboVoices.Size = New System.Drawing.Size(214, 21)
        Me.cboVoices.TabIndex = 29
        Me.cboVoices.Visible = False
        '
        'lblPlaybackRate
        '
        Me.lblPlaybackRate.Location = New System.Drawing.Point(24, 40)
        Me.lblPlaybackRate.Name = "lblPlaybackRate"
        Me.lblPlaybackRate.Size = New System.Drawing.Size(214, 21)
        Me.lblPlaybackRate.TabIndex = 29
        Me.lblPlaybackRate.Text = "lblPlaybackRate"
        Me.lblPlaybackRate.Visible = False
        '
        'tbPlaybackRate
        '
        Me.tbPlaybackRate.Location = New System.Drawing.Point(24, 40)
        Me.tbPlaybackRate.Name = "tbPlaybackRate"
        Me.tbPlaybackRate.Size = New System.Drawing.Size(214, 42)
        Me.tbPlaybackRate.TabIndex = 29
        Me.tbPlaybackRate.Text = "tbPlaybackRate"
        Me.tbPlaybackRate.Visible = False
        '
        'chkTTSBookmarks
        '
        Me.chkTTSBookmarks.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.chkTTSBookmarks.Name = "chkTTSBookmarks"
        Me.chkTTSBookmarks.Size = New System.Drawing.Size(49, 16)
        Me.chkTTSBookmarks.TabIndex = 8
        Me.chkTTSBookmarks.Text = "chkTTSBookmarks"
        '
        'chkTTSSubtitles
        '
        Me.chkTTSSubtitles.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.chkTTSSubtitles.Name = "chkTTSSubtitles"
        Me.chkTTSSubtitles.Size = New System.Drawing.Size(49, 16)
        Me.chkTTSSubtitles.TabIndex = 8
        Me.chkTTSSubtitles.Text = "chkTTSSubtitles"
        '
        'chkTTSBeep
        '
        Me.chkTTSBeep.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.chkTTSBeep.Name = "chkTTSBeep"
        Me.chkTTSBeep.Size = New System.Drawing.Size(49, 16)
        Me.chkTTSBeep.TabIndex = 8
        Me.chkTTSBeep.Text = "chkTTSBeep"
        '
        'chkTTSSilence
        '
        Me.chkTTSSilence.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.chkTTSSilence.Name = "chkTTSSilence"
        Me.chkTTSSilence.Size = New System.Drawing.Size(49, 16)
        Me.chkTTSSilence.TabIndex = 8
        Me.chkTTSSilence.Text = "chkTTSSilence"
        '
        'tbSilenceRatio
        '
        Me.tbSilenceRatio.Location = New System.Drawing.Point(GAP_Y, 6)
        Me.tbSilenceRatio.Name = "tbSilenceRatio"
        Me.tbSilenceRatio.Size = New System.Drawing.Size(49, 42)
        Me.tbSilenceRatio.TabIndex = 8
        Me.tbSilenceRatio.Text = "tbSilenceRatio"
        '
        'lblRateFaster
        '
        Me.lblRateFaster.AutoSize = True
        Me.lblRateFaster.Location = New System.Drawing.Point(520, 269)
        Me.lblRateFaster.Name = "lblRateFaster"
        Me.lblRateFaster.Size = New System.Drawing.Size(46, 13)
        Me.lblRateFaster.TabIndex = 37
        Me.lblRateFaster.Text = "lblFaster"
        '
        'lblRateSlower
        '
        Me.lblRateSlower.AutoSize = True
        Me.lblRateSlower.Location = New System.Drawing.Point(177, 269)
        Me.lblRateSlower.Name = "lblRateSlower"
        Me.lblRateSlower.Size = New System.Drawing.Size(49, 13)
        Me.lblRateSlower.TabIndex = 36
        Me.lblRateSlower.Text = "lblSlower"
        '
        'lblRateDefault
        '
        Me.lblRateDefault.AutoSize = True
        Me.lblRateDefault.Location = New System.Drawing.Point(345, 242)
        Me.lblRateDefault.Name = "lblRateDefault"
        Me.lblRateDefault.Size = New System.Drawing.Size(50, 13)
        Me.lblRateDefault.TabIndex = 39
        Me.lblRateDefault.Text = "lblNormal"
        '
        'PanelRateTBDefault
        '
        Me.PanelRateTBDefault.BackColor = System.Drawing.SystemColors.HotTrack
        Me.PanelRateTBDefault.Enabled = False
        Me.PanelRateTBDefault.Location = New System.Drawing.Point(360, 261)
        Me.PanelRateTBDefault.Name = "PanelRateTBDefault"
        Me.PanelRateTBDefault.Size = New System.Drawing.Size(1, 25)
        Me.PanelRateTBDefault.TabIndex = 38
        '
        'PanelSilenceTBDefault
        '
        Me.PanelSilenceTBDefault.BackColor = System.Drawing.SystemColors.HotTrack
        Me.PanelSilenceTBDefault.Enabled = False
        Me.PanelSilenceTBDefault.Location = New System.Drawing.Point(151, 68)
        Me.PanelSilenceTBDefault.Name = "PanelSilenceTBDefault"
        Me.PanelSilenceTBDefault.Size = New System.Drawing.Size(1, 25)
        Me.PanelSilenceTBDefault.TabIndex = 25
        '
        'lblSilenceDefault
        '
        Me.lblSilenceDefault.AutoSize = True
        Me.lblSilenceDefault.Location = New System.Drawing.Point(155, 52)
        Me.lblSilenceDefault.Name = "lblSilenceDefault"
        Me.lblSilenceDefault.Size = New System.Drawing.Size(86, 13)
        Me.lblSilenceDefault.TabIndex = 28
        Me.lblSilenceDefault.Text = "lblSilenceDefault"
        '
        'lblSilenceMax
        '
        Me.lblSilenceMax.AutoSize = True
        Me.lblSilenceMax.Location = New System.Drawing.Point(326, 68)
        Me.lblSilenceMax.Name = "lblSilenceMax"
        Me.lblSilenceMax.Size = New System.Drawing.Size(72, 13)
        Me.lblSilenceMax.TabIndex = INDENT
        Me.lblSilenceMax.Text = "lblSilenceMax"
        '
        'lblSilenceMin
        '
        Me.lblSilenceMin.AutoSize = True
        Me.lblSilenceMin.Location = New System.Drawing.Point(-20, 68)
        Me.lblSilenceMin.Name = "lblSilenceMin"
        Me.lblSilenceMin.Size = New System.Drawing.Size(69, 13)
        Me.lblSilenceMin.TabIndex = 27
        Me.lblSilenceMin.Text = "lblSilenceMin"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPosition, Me.mnuName, Me.mnuLocation})
        '
        'mnuPosition
        '
        Me.mnuPosition.Index = 0
        Me.mnuPosition.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPositionAsc, Me.mnuPositionDesc})
        Me.mnuPosition.Text = "Use students' position numbers"
        '
        'mnuPositionAsc
        '
        Me.mnuPositionAsc.Index = 0
        Me.mnuPositionAsc.Text = "Ascending order"
        '
        'mnuPositionDesc
        '
        Me.mnuPositionDesc.Index = 1
        Me.mnuPositionDesc.Text = "Descending order"
        '
        'mnuName
        '
        Me.mnuName.Index = 1
        Me.mnuName.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNameAsc, Me.mnuNameDesc})
        Me.mnuName.Text = "Use students' names"
        '
        'mnuNameAsc
        '
        Me.mnuNameAsc.Index = 0
        Me.mnuNameAsc.Text = "Ascending order"
        '
        'mnuNameDesc
        '
        Me.mnuNameDesc.Index = 1
        Me.mnuNameDesc.Text = "Descending order"
        '
        'mnuLocation
        '
        Me.mnuLocation.Index = 2
        Me.mnuLocation.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFrontToBack, Me.mnuBackToFront})
        Me.mnuLocation.Text = "Use students' locations"
        '
        'mnuFrontToBack
        '
        Me.mnuFrontToBack.Index = 0
        Me.mnuFrontToBack.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFrontToBackLeftToRight, Me.mnuFrontToBackRightToLeft})
        Me.mnuFrontToBack.Text = "Front to Back"
        '
        'mnuFrontToBackLeftToRight
        '
        Me.mnuFrontToBackLeftToRight.Index = 0
        Me.mnuFrontToBackLeftToRight.Text = "Left to Right"
        '
        'mnuFrontToBackRightToLeft
        '
        Me.mnuFrontToBackRightToLeft.Index = 1
        Me.mnuFrontToBackRightToLeft.Text = "Right to Left"
        '
        'mnuBackToFront
        '
        Me.mnuBackToFront.Index = 1
        Me.mnuBackToFront.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBackToFrntLeftToRight, Me.mnuBackToFrntRightToLeft})
        Me.mnuBackToFront.Text = "Back to Front "
        '
        'mnuBackToFrntLeftToRight
        '
        Me.mnuBackToFrntLeftToRight.Index = 0
        Me.mnuBackToFrntLeftToRight.Text = "Left to Right"
        '
        'mnuBackToFrntRightToLeft
        '
        Me.mnuBackToFrntRightToLeft.Index = 1
        Me.mnuBackToFrntRightToLeft.Text = "Right to Left"
        '
        'pnlLiveStream
        '
        Me.pnlLiveStream.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLiveStream.Controls.Add(Me.lnkStreamCompnentMissing)
        Me.pnlLiveStream.Controls.Add(Me.gbVideoInput)
        Me.pnlLiveStream.Controls.Add(Me.lblSelectedStreamer)
        Me.pnlLiveStream.Controls.Add(Me.lblSelectedStreamerCaption)
        Me.pnlLiveStream.Controls.Add(Me.gbDeinterlace)
        Me.pnlLiveStream.Controls.Add(Me.gbNorm)
        Me.pnlLiveStream.Controls.Add(Me.gbVideoSize)
        Me.pnlLiveStream.Controls.Add(Me.gbStreamRate)
        Me.pnlLiveStream.Controls.Add(Me.lstStreamers)
        Me.pnlLiveStream.Controls.Add(Me.lblStreamers)
        Me.pnlLiveStream.Location = New System.Drawing.Point(436, 262)
        Me.pnlLiveStream.Name = "pnlLiveStream"
        Me.pnlLiveStream.Size = New System.Drawing.Size(472, 100)
        Me.pnlLiveStream.TabIndex = 11
        Me.pnlLiveStream.Visible = False
        '
        'lnkStreamCompnentMissing
        '
        Me.lnkStreamCompnentMissing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkStreamCompnentMissing.LinkColor = System.Drawing.Color.Blue
        Me.lnkStreamCompnentMissing.Location = New System.Drawing.Point(34, 410)
        Me.lnkStreamCompnentMissing.Name = "lnkStreamCompnentMissing"
        Me.lnkStreamCompnentMissing.Size = New System.Drawing.Size(290, 16)
        Me.lnkStreamCompnentMissing.TabIndex = 12
        Me.lnkStreamCompnentMissing.TabStop = True
        Me.lnkStreamCompnentMissing.Text = "lnkStreamCompnentMissing"
        Me.lnkStreamCompnentMissing.Visible = False
        '
        'gbVideoInput
        '
        Me.gbVideoInput.Controls.Add(Me.rbSVideo1)
        Me.gbVideoInput.Controls.Add(Me.rbCompViaSvideo)
        Me.gbVideoInput.Controls.Add(Me.rbComposite2)
        Me.gbVideoInput.Controls.Add(Me.rbComposite1)
        Me.gbVideoInput.Location = New System.Drawing.Point(226, 160)
        Me.gbVideoInput.Name = "gbVideoInput"
        Me.gbVideoInput.Size = New System.Drawing.Size(214, 134)
        Me.gbVideoInput.TabIndex = 11
        Me.gbVideoInput.TabStop = False
        Me.gbVideoInput.Text = "gbVideoInput"
        Me.gbVideoInput.Visible = False
        '
        'rbSVideo1
        '
        Me.rbSVideo1.Checked = True
        Me.rbSVideo1.Location = New System.Drawing.Point(16, 90)
        Me.rbSVideo1.Name = "rbSVideo1"
        Me.rbSVideo1.Size = New System.Drawing.Size(110, 14)
        Me.rbSVideo1.TabIndex = 3
        Me.rbSVideo1.TabStop = True
        Me.rbSVideo1.Text = "rbSVideo1"
        '
        'rbCompViaSvideo
        '
        Me.rbCompViaSvideo.Location = New System.Drawing.Point(22, 70)
        Me.rbCompViaSvideo.Name = "rbCompViaSvideo"
        Me.rbCompViaSvideo.Size = New System.Drawing.Size(182, 14)
        Me.rbCompViaSvideo.TabIndex = 2
        Me.rbCompViaSvideo.Text = "rbCompViaSvideo"
        '
        'rbComposite2
        '
        Me.rbComposite2.Location = New System.Drawing.Point(24, 50)
        Me.rbComposite2.Name = "rbComposite2"
        Me.rbComposite2.Size = New System.Drawing.Size(182, 14)
        Me.rbComposite2.TabIndex = 1
        Me.rbComposite2.Text = "rbComposite2"
        '
        'rbComposite1
        '
        Me.rbComposite1.Location = New System.Drawing.Point(22, 34)
        Me.rbComposite1.Name = "rbComposite1"
        Me.rbComposite1.Size = New System.Drawing.Size(140, 14)
        Me.rbComposite1.TabIndex = 0
        Me.rbComposite1.Text = "rbComposite1"
        '
        'lblSelectedStreamer
        '
        Me.lblSelectedStreamer.BackColor = System.Drawing.Color.White
        Me.lblSelectedStreamer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedStreamer.Location = New System.Drawing.Point(28, 28)
        Me.lblSelectedStreamer.Name = "lblSelectedStreamer"
        Me.lblSelectedStreamer.Size = New System.Drawing.Size(292, 16)
        Me.lblSelectedStreamer.TabIndex = GAP_Y
        Me.lblSelectedStreamer.Text = "lblSelectedStreamer"
        Me.lblSelectedStreamer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSelectedStreamerCaption
        '
        Me.lblSelectedStreamerCaption.AutoSize = True
        Me.lblSelectedStreamerCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectedStreamerCaption.Location = New System.Drawing.Point(32, GAP_Y)
        Me.lblSelectedStreamerCaption.Name = "lblSelectedStreamerCaption"
        Me.lblSelectedStreamerCaption.Size = New System.Drawing.Size(137, 13)
        Me.lblSelectedStreamerCaption.TabIndex = 9
        Me.lblSelectedStreamerCaption.Text = "lblSelectedStreamerCaption"
        '
        'gbDeinterlace
        '
        Me.gbDeinterlace.Controls.Add(Me.rbDeinterlaceX)
        Me.gbDeinterlace.Controls.Add(Me.rbDeinterlaceScale)
        Me.gbDeinterlace.Controls.Add(Me.rbDeinterlaceNone)
        Me.gbDeinterlace.Location = New System.Drawing.Point(250, 290)
        Me.gbDeinterlace.Name = "gbDeinterlace"
        Me.gbDeinterlace.Size = New System.Drawing.Size(180, 94)
        Me.gbDeinterlace.TabIndex = 8
        Me.gbDeinterlace.TabStop = False
        Me.gbDeinterlace.Text = "gbDeinterlace"
        Me.gbDeinterlace.Visible = False
        '
        'rbDeinterlaceX
        '
        Me.rbDeinterlaceX.Location = New System.Drawing.Point(GAP_Y, 62)
        Me.rbDeinterlaceX.Name = "rbDeinterlaceX"
        Me.rbDeinterlaceX.Size = New System.Drawing.Size(120, 16)
        Me.rbDeinterlaceX.TabIndex = 7
        Me.rbDeinterlaceX.Tag = "2"
        Me.rbDeinterlaceX.Text = "rbDeinterlaceX"
        '
        'rbDeinterlaceScale
        '
        Me.rbDeinterlaceScale.Checked = True
        Me.rbDeinterlaceScale.Location = New System.Drawing.Point(8, 42)
        Me.rbDeinterlaceScale.Name = "rbDeinterlaceScale"
        Me.rbDeinterlaceScale.Size = New System.Drawing.Size(120, 16)
        Me.rbDeinterlaceScale.TabIndex = 6
        Me.rbDeinterlaceScale.TabStop = True
        Me.rbDeinterlaceScale.Tag = "1"
        Me.rbDeinterlaceScale.Text = "rbDeinterlaceScale"
        '
        'rbDeinterlaceNone
        '
        Me.rbDeinterlaceNone.Location = New System.Drawing.Point(8, INDENT)
        Me.rbDeinterlaceNone.Name = "rbDeinterlaceNone"
        Me.rbDeinterlaceNone.Size = New System.Drawing.Size(120, 16)
        Me.rbDeinterlaceNone.TabIndex = 5
        Me.rbDeinterlaceNone.Tag = "0"
        Me.rbDeinterlaceNone.Text = "rbDeinterlaceNone"
        '
        'gbNorm
        '
        Me.gbNorm.Controls.Add(Me.rbNormNTSC)
        Me.gbNorm.Controls.Add(Me.rbNormPal)
        Me.gbNorm.Location = New System.Drawing.Point(32, 292)
        Me.gbNorm.Name = "gbNorm"
        Me.gbNorm.Size = New System.Drawing.Size(180, 72)
        Me.gbNorm.TabIndex = 7
        Me.gbNorm.TabStop = False
        Me.gbNorm.Text = "gbNorm"
        Me.gbNorm.Visible = False
        '
        'rbNormNTSC
        '
        Me.rbNormNTSC.Location = New System.Drawing.Point(8, 42)
        Me.rbNormNTSC.Name = "rbNormNTSC"
        Me.rbNormNTSC.Size = New System.Drawing.Size(120, 16)
        Me.rbNormNTSC.TabIndex = 6
        Me.rbNormNTSC.Tag = "1"
        Me.rbNormNTSC.Text = "rbNormNTSC"
        '
        'rbNormPal
        '
        Me.rbNormPal.Checked = True
        Me.rbNormPal.Location = New System.Drawing.Point(8, INDENT)
        Me.rbNormPal.Name = "rbNormPal"
        Me.rbNormPal.Size = New System.Drawing.Size(120, 16)
        Me.rbNormPal.TabIndex = 5
        Me.rbNormPal.TabStop = True
        Me.rbNormPal.Tag = "0"
        Me.rbNormPal.Text = "rbNormPal"
        '
        'gbVideoSize
        '
        Me.gbVideoSize.Controls.Add(Me.rbVideoSizeGCIF)
        Me.gbVideoSize.Controls.Add(Me.rbVideoSizeCIF)
        Me.gbVideoSize.Controls.Add(Me.rbVideoSizeD1)
        Me.gbVideoSize.Location = New System.Drawing.Point(252, 184)
        Me.gbVideoSize.Name = "gbVideoSize"
        Me.gbVideoSize.Size = New System.Drawing.Size(180, 94)
        Me.gbVideoSize.TabIndex = 6
        Me.gbVideoSize.TabStop = False
        Me.gbVideoSize.Text = "gbVideoSize"
        '
        'rbVideoSizeGCIF
        '
        Me.rbVideoSizeGCIF.Location = New System.Drawing.Point(GAP_Y, 62)
        Me.rbVideoSizeGCIF.Name = "rbVideoSizeGCIF"
        Me.rbVideoSizeGCIF.Size = New System.Drawing.Size(120, 16)
        Me.rbVideoSizeGCIF.TabIndex = 7
        Me.rbVideoSizeGCIF.Tag = "2"
        Me.rbVideoSizeGCIF.Text = "rbVideoSizeGCIF"
        '
        'rbVideoSizeCIF
        '
        Me.rbVideoSizeCIF.Location = New System.Drawing.Point(8, 42)
        Me.rbVideoSizeCIF.Name = "rbVideoSizeCIF"
        Me.rbVideoSizeCIF.Size = New System.Drawing.Size(120, 16)
        Me.rbVideoSizeCIF.TabIndex = 6
        Me.rbVideoSizeCIF.Tag = "1"
        Me.rbVideoSizeCIF.Text = "rbVideoSizeCIF"
        '
        'rbVideoSizeD1
        '
        Me.rbVideoSizeD1.Checked = True
        Me.rbVideoSizeD1.Location = New System.Drawing.Point(8, INDENT)
        Me.rbVideoSizeD1.Name = "rbVideoSizeD1"
        Me.rbVideoSizeD1.Size = New System.Drawing.Size(120, 16)
        Me.rbVideoSizeD1.TabIndex = 5
        Me.rbVideoSizeD1.TabStop = True
        Me.rbVideoSizeD1.Tag = "0"
        Me.rbVideoSizeD1.Text = "rbVideoSizeD1"
        '
        'gbStreamRate
        '
        Me.gbStreamRate.Controls.Add(Me.rbStreamRateMobile)
        Me.gbStreamRate.Controls.Add(Me.rbStreamRateLow)
        Me.gbStreamRate.Controls.Add(Me.rbStreamRateMedium)
        Me.gbStreamRate.Controls.Add(Me.rbStreamRateHigh)
        Me.gbStreamRate.Controls.Add(Me.rbStreamRateBest)
        Me.gbStreamRate.Location = New System.Drawing.Point(28, 178)
        Me.gbStreamRate.Name = "gbStreamRate"
        Me.gbStreamRate.Size = New System.Drawing.Size(210, 102)
        Me.gbStreamRate.TabIndex = 5
        Me.gbStreamRate.TabStop = False
        Me.gbStreamRate.Text = "gbStreamRate"
        Me.gbStreamRate.Visible = False
        '
        'rbStreamRateMobile
        '
        Me.rbStreamRateMobile.Location = New System.Drawing.Point(18, 74)
        Me.rbStreamRateMobile.Name = "rbStreamRateMobile"
        Me.rbStreamRateMobile.Size = New System.Drawing.Size(150, 16)
        Me.rbStreamRateMobile.TabIndex = 4
        Me.rbStreamRateMobile.Tag = "4"
        Me.rbStreamRateMobile.Text = "rbStreamRateMobile"
        '
        'rbStreamRateLow
        '
        Me.rbStreamRateLow.Location = New System.Drawing.Point(18, 58)
        Me.rbStreamRateLow.Name = "rbStreamRateLow"
        Me.rbStreamRateLow.Size = New System.Drawing.Size(150, 16)
        Me.rbStreamRateLow.TabIndex = 3
        Me.rbStreamRateLow.Tag = "3"
        Me.rbStreamRateLow.Text = "rbStreamRateLow"
        '
        'rbStreamRateMedium
        '
        Me.rbStreamRateMedium.Location = New System.Drawing.Point(14, 52)
        Me.rbStreamRateMedium.Name = "rbStreamRateMedium"
        Me.rbStreamRateMedium.Size = New System.Drawing.Size(150, 16)
        Me.rbStreamRateMedium.TabIndex = 2
        Me.rbStreamRateMedium.Tag = "2"
        Me.rbStreamRateMedium.Text = "rbStreamRateMedium"
        '
        'rbStreamRateHigh
        '
        Me.rbStreamRateHigh.Location = New System.Drawing.Point(14, 40)
        Me.rbStreamRateHigh.Name = "rbStreamRateHigh"
        Me.rbStreamRateHigh.Size = New System.Drawing.Size(180, 16)
        Me.rbStreamRateHigh.TabIndex = 1
        Me.rbStreamRateHigh.Tag = "1"
        Me.rbStreamRateHigh.Text = "rbStreamRateHigh"
        '
        'rbStreamRateBest
        '
        Me.rbStreamRateBest.Checked = True
        Me.rbStreamRateBest.Location = New System.Drawing.Point(14, 24)
        Me.rbStreamRateBest.Name = "rbStreamRateBest"
        Me.rbStreamRateBest.Size = New System.Drawing.Size(180, 16)
        Me.rbStreamRateBest.TabIndex = 0
        Me.rbStreamRateBest.TabStop = True
        Me.rbStreamRateBest.Tag = "0"
        Me.rbStreamRateBest.Text = "rbStreamRateBest"
        '
        'lstStreamers
        '
        Me.lstStreamers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAddress, Me.colStatus})
        Me.lstStreamers.HideSelection = False
        Me.lstStreamers.Location = New System.Drawing.Point(16, 72)
        Me.lstStreamers.MultiSelect = False
        Me.lstStreamers.Name = "lstStreamers"
        Me.lstStreamers.Size = New System.Drawing.Size(450, 76)
        Me.lstStreamers.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstStreamers.TabIndex = 4
        Me.lstStreamers.UseCompatibleStateImageBehavior = False
        Me.lstStreamers.View = System.Windows.Forms.View.Details
        '
        'colAddress
        '
        Me.colAddress.Text = "Address"
        Me.colAddress.Width = 300
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 116
        '
        'lblStreamers
        '
        Me.lblStreamers.AutoSize = True
        Me.lblStreamers.BackColor = System.Drawing.Color.Transparent
        Me.lblStreamers.Location = New System.Drawing.Point(28, 46)
        Me.lblStreamers.Name = "lblStreamers"
        Me.lblStreamers.Size = New System.Drawing.Size(64, 13)
        Me.lblStreamers.TabIndex = 3
        Me.lblStreamers.Text = "lblStreamers"
        '
        'pnlWait
        '
        Me.pnlWait.Controls.Add(Me.lnkWaitCancel)
        Me.pnlWait.Controls.Add(Me.lblWait)
        Me.pnlWait.Location = New System.Drawing.Point(40, 468)
        Me.pnlWait.Name = "pnlWait"
        Me.pnlWait.Size = New System.Drawing.Size(328, 118)
        Me.pnlWait.TabIndex = 12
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
        'pnlSystem
        '
        Me.pnlSystem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSystem.Controls.Add(Me.pnlSystemConfig)
        Me.pnlSystem.Controls.Add(Me.pnlLogs)
        Me.pnlSystem.Location = New System.Drawing.Point(436, 377)
        Me.pnlSystem.Name = "pnlSystem"
        Me.pnlSystem.Size = New System.Drawing.Size(368, 255)
        Me.pnlSystem.TabIndex = 13
        Me.pnlSystem.Visible = False
        '
        'pnlSystemConfig
        '
        Me.pnlSystemConfig.Controls.Add(Me.btnSystemConfig)
        Me.pnlSystemConfig.Controls.Add(Me.lblSystemConfigCaption)
        Me.pnlSystemConfig.Location = New System.Drawing.Point(4, 171)
        Me.pnlSystemConfig.Name = "pnlSystemConfig"
        Me.pnlSystemConfig.Size = New System.Drawing.Size(350, 74)
        Me.pnlSystemConfig.TabIndex = 1
        '
        'btnSystemConfig
        '
        Me.btnSystemConfig.Location = New System.Drawing.Point(19, 36)
        Me.btnSystemConfig.Name = "btnSystemConfig"
        Me.btnSystemConfig.Size = New System.Drawing.Size(139, 24)
        Me.btnSystemConfig.TabIndex = 11
        Me.btnSystemConfig.Text = "btnSystemConfig"
        Me.btnSystemConfig.UseVisualStyleBackColor = True
        '
        'lblSystemConfigCaption
        '
        Me.lblSystemConfigCaption.AutoSize = True
        Me.lblSystemConfigCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblSystemConfigCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystemConfigCaption.Location = New System.Drawing.Point(18, 9)
        Me.lblSystemConfigCaption.Name = "lblSystemConfigCaption"
        Me.lblSystemConfigCaption.Size = New System.Drawing.Size(139, 13)
        Me.lblSystemConfigCaption.TabIndex = GAP_Y
        Me.lblSystemConfigCaption.Text = "lblSystemConfigCaption"
        '
        'pnlLogs
        '
        Me.pnlLogs.Controls.Add(Me.lnkLogsRemove)
        Me.pnlLogs.Controls.Add(Me.lnkLogsTutor)
        Me.pnlLogs.Controls.Add(Me.lnkLogsCompress)
        Me.pnlLogs.Controls.Add(Me.lnkLogsOpen)
        Me.pnlLogs.Controls.Add(Me.rbLogsExtended)
        Me.pnlLogs.Controls.Add(Me.rbLogsStandard)
        Me.pnlLogs.Controls.Add(Me.lblLogsCaption)
        Me.pnlLogs.Location = New System.Drawing.Point(0, 0)
        Me.pnlLogs.Name = "pnlLogs"
        Me.pnlLogs.Size = New System.Drawing.Size(352, 161)
        Me.pnlLogs.TabIndex = 0
        '
        'lnkLogsRemove
        '
        Me.lnkLogsRemove.Location = New System.Drawing.Point(13, 139)
        Me.lnkLogsRemove.Name = "lnkLogsRemove"
        Me.lnkLogsRemove.Size = New System.Drawing.Size(268, 18)
        Me.lnkLogsRemove.TabIndex = 15
        Me.lnkLogsRemove.TabStop = True
        Me.lnkLogsRemove.Text = "lnkLogsRemove"
        '
        'lnkLogsTutor
        '
        Me.lnkLogsTutor.Location = New System.Drawing.Point(12, 90)
        Me.lnkLogsTutor.Name = "lnkLogsTutor"
        Me.lnkLogsTutor.Size = New System.Drawing.Size(268, 18)
        Me.lnkLogsTutor.TabIndex = 14
        Me.lnkLogsTutor.TabStop = True
        Me.lnkLogsTutor.Text = "lnkLogsTutor"
        '
        'lnkLogsCompress
        '
        Me.lnkLogsCompress.Location = New System.Drawing.Point(12, 108)
        Me.lnkLogsCompress.Name = "lnkLogsCompress"
        Me.lnkLogsCompress.Size = New System.Drawing.Size(268, 18)
        Me.lnkLogsCompress.TabIndex = 13
        Me.lnkLogsCompress.TabStop = True
        Me.lnkLogsCompress.Text = "lnkLogsCompress"
        '
        'lnkLogsOpen
        '
        Me.lnkLogsOpen.Location = New System.Drawing.Point(16, 70)
        Me.lnkLogsOpen.Name = "lnkLogsOpen"
        Me.lnkLogsOpen.Size = New System.Drawing.Size(268, 18)
        Me.lnkLogsOpen.TabIndex = 12
        Me.lnkLogsOpen.TabStop = True
        Me.lnkLogsOpen.Text = "lnkLogsOpen"
        '
        'rbLogsExtended
        '
        Me.rbLogsExtended.Location = New System.Drawing.Point(14, 52)
        Me.rbLogsExtended.Name = "rbLogsExtended"
        Me.rbLogsExtended.Size = New System.Drawing.Size(254, 18)
        Me.rbLogsExtended.TabIndex = 11
        Me.rbLogsExtended.Text = "rbLogsExtended"
        '
        'rbLogsStandard
        '
        Me.rbLogsStandard.Checked = True
        Me.rbLogsStandard.Location = New System.Drawing.Point(14, 34)
        Me.rbLogsStandard.Name = "rbLogsStandard"
        Me.rbLogsStandard.Size = New System.Drawing.Size(254, 18)
        Me.rbLogsStandard.TabIndex = GAP_Y
        Me.rbLogsStandard.TabStop = True
        Me.rbLogsStandard.Text = "rbLogsStandard"
        '
        'lblLogsCaption
        '
        Me.lblLogsCaption.AutoSize = True
        Me.lblLogsCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblLogsCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogsCaption.Location = New System.Drawing.Point(14, GAP_Y)
        Me.lblLogsCaption.Name = "lblLogsCaption"
        Me.lblLogsCaption.Size = New System.Drawing.Size(90, 13)
        Me.lblLogsCaption.TabIndex = 9
        Me.lblLogsCaption.Text = "lblLogsCaption"
        '
        'lnkTutorFileException
        '
        Me.lnkTutorFileException.AutoSize = True
        Me.lnkTutorFileException.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkTutorFileException.Location = New System.Drawing.Point(810, 544)
        Me.lnkTutorFileException.Name = "lnkTutorFileException"
        Me.lnkTutorFileException.Size = New System.Drawing.Size(130, 13)
        Me.lnkTutorFileException.TabIndex = 14
        Me.lnkTutorFileException.TabStop = True
        Me.lnkTutorFileException.Text = "lnkTutorFileException"
        Me.lnkTutorFileException.Visible = False
        '
        'lnkApplicationException
        '
        Me.lnkApplicationException.AutoSize = True
        Me.lnkApplicationException.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkApplicationException.Location = New System.Drawing.Point(814, 568)
        Me.lnkApplicationException.Name = "lnkApplicationException"
        Me.lnkApplicationException.Size = New System.Drawing.Size(143, 13)
        Me.lnkApplicationException.TabIndex = 15
        Me.lnkApplicationException.TabStop = True
        Me.lnkApplicationException.Text = "lnkApplicationException"
        Me.lnkApplicationException.Visible = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Location = New System.Drawing.Point(17, 593)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(320, 36)
        Me.pnlBottom.TabIndex = 16
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(16, 13)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.Visible = False
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'tmrThumbnail
        '
        Me.tmrThumbnail.Interval = 1000
        '
        'lblSelectActivities
        '
        Me.lblSelectActivities.AutoSize = True
        Me.lblSelectActivities.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectActivities.Location = New System.Drawing.Point(145, 22)
        Me.lblSelectActivities.Name = "lblSelectActivities"
        Me.lblSelectActivities.Size = New System.Drawing.Size(89, 13)
        Me.lblSelectActivities.TabIndex = 35
        Me.lblSelectActivities.Text = "lblSelectActivities"
        Me.lblSelectActivities.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmPreferencies
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(924, 642)
        Me.Controls.Add(Me.pnlTutor)
        Me.Controls.Add(Me.pnlSystem)
        Me.Controls.Add(Me.pnlLogin)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lnkApplicationException)
        Me.Controls.Add(Me.lnkTutorFileException)
        Me.Controls.Add(Me.pnlWait)
        Me.Controls.Add(Me.pnlLiveStream)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPreferencies"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmPreferencies"
        Me.pnlTutor.ResumeLayout(False)
        Me.pnlTutor.PerformLayout()
        Me.pnlTutorThumbnail.ResumeLayout(False)
        Me.pnlTutorThumbnail.PerformLayout()
        CType(Me.thumbSlider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTutorLanguage.ResumeLayout(False)
        Me.pnlTutorLanguage.PerformLayout()
        Me.pnlTutorInfo.ResumeLayout(False)
        Me.pnlTutorInfo.PerformLayout()
        Me.pnlTutorSettings.ResumeLayout(False)
        Me.pnlTutorSettings.PerformLayout()
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.gbStudIdentification.ResumeLayout(False)
        Me.gbStudName.ResumeLayout(False)
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlExpandCollapse.ResumeLayout(False)
        Me.pnlExpandCollapse.PerformLayout()
        CType(Me.picCollapseAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExpandAll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlActivity.ResumeLayout(False)
        Me.pnlActivity.PerformLayout()
        Me.pnlView.ResumeLayout(False)
        Me.pnlScreenTransfer.ResumeLayout(False)
        Me.pnlInternet.ResumeLayout(False)
        Me.pnlInternet.PerformLayout()
        Me.pnlAudio.ResumeLayout(False)
        Me.pnlAudio.PerformLayout()
        Me.pnlMonitorLine.ResumeLayout(False)
        CType(Me.tbVADSensitivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFolders.ResumeLayout(False)
        Me.pnlFolders.PerformLayout()
        Me.pnlAutoscan.ResumeLayout(False)
        Me.pnlAutoscan.PerformLayout()
        Me.pnlThumbNail.ResumeLayout(False)
        Me.pnlThumbNail.PerformLayout()
        Me.pnlWlan.ResumeLayout(False)
        Me.pnlWlan.PerformLayout()
        Me.pnlTTS.ResumeLayout(False)
        Me.pnlTTS.PerformLayout()
        CType(Me.tbPlaybackRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbSilenceRatio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLiveStream.ResumeLayout(False)
        Me.pnlLiveStream.PerformLayout()
        Me.gbVideoInput.ResumeLayout(False)
        Me.gbDeinterlace.ResumeLayout(False)
        Me.gbNorm.ResumeLayout(False)
        Me.gbVideoSize.ResumeLayout(False)
        Me.gbStreamRate.ResumeLayout(False)
        Me.pnlWait.ResumeLayout(False)
        Me.pnlWait.PerformLayout()
        Me.pnlSystem.ResumeLayout(False)
        Me.pnlSystemConfig.ResumeLayout(False)
        Me.pnlSystemConfig.PerformLayout()
        Me.pnlLogs.ResumeLayout(False)
        Me.pnlLogs.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
