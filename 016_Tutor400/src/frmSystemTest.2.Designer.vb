Partial Class frmSystemTest
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSystemTest))
        Me.lblSession = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.rtxtStuds = New System.Windows.Forms.RichTextBox
        Me.lblStudCount = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tmrAudiotest = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.gbActivityTest = New System.Windows.Forms.GroupBox
        Me.txtInterrupt = New System.Windows.Forms.TextBox
        Me.chkDiscard = New System.Windows.Forms.CheckBox
        Me.gbTracks = New System.Windows.Forms.GroupBox
        Me.chkCollectMasterTrack = New System.Windows.Forms.CheckBox
        Me.chkCollectStudTrack = New System.Windows.Forms.CheckBox
        Me.gbFileType = New System.Windows.Forms.GroupBox
        Me.rbVMA = New System.Windows.Forms.RadioButton
        Me.rbMff = New System.Windows.Forms.RadioButton
        Me.rbWav = New System.Windows.Forms.RadioButton
        Me.rbMP3 = New System.Windows.Forms.RadioButton
        Me.lnkCollectionFolder = New System.Windows.Forms.LinkLabel
        Me.chkCollect = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtIntervalOFF = New System.Windows.Forms.TextBox
        Me.lblActivityStarttime = New System.Windows.Forms.Label
        Me.lblSesState = New System.Windows.Forms.Label
        Me.chkStart = New System.Windows.Forms.CheckBox
        Me.txtInterval = New System.Windows.Forms.TextBox
        Me.lblCurLoop = New System.Windows.Forms.Label
        Me.lblMediaSource = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkRecProgTrack = New System.Windows.Forms.CheckBox
        Me.lblActivity = New System.Windows.Forms.Label
        Me.chkStudTrack = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.lblUtilLoop = New System.Windows.Forms.Label
        Me.chkWebSession = New System.Windows.Forms.CheckBox
        Me.chkWebMaster = New System.Windows.Forms.CheckBox
        Me.lblUtilStatus = New System.Windows.Forms.Label
        Me.lblWebTestStartTime = New System.Windows.Forms.Label
        Me.btnUtilSingleTest = New System.Windows.Forms.Button
        Me.chkUtil = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtWebInterval = New System.Windows.Forms.TextBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnUserInfo = New System.Windows.Forms.Button
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkMonitorClose = New System.Windows.Forms.CheckBox
        Me.chkMonitorViewDiscuss = New System.Windows.Forms.CheckBox
        Me.lblMonitorTestStarttime = New System.Windows.Forms.Label
        Me.lblMonitorViewTestStatus = New System.Windows.Forms.Label
        Me.chkMonitorViewTestStart = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtMonitorViewInterval = New System.Windows.Forms.TextBox
        Me.lblMonitorViewTestCounter = New System.Windows.Forms.Label
        Me.lnkSnapshotInterval = New System.Windows.Forms.LinkLabel
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblResponseStarttime = New System.Windows.Forms.Label
        Me.lblTestFile = New System.Windows.Forms.Label
        Me.btnTestResponse = New System.Windows.Forms.Button
        Me.txtResponse = New System.Windows.Forms.TextBox
        Me.chkPlayerResponse = New System.Windows.Forms.CheckBox
        Me.chkPropertyResponse = New System.Windows.Forms.CheckBox
        Me.chkResponseTest = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtRespnseInterval = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblThumbStarttime = New System.Windows.Forms.Label
        Me.btnThumbtest = New System.Windows.Forms.Button
        Me.lblThumbNailStatus = New System.Windows.Forms.Label
        Me.txtThumbNail = New System.Windows.Forms.TextBox
        Me.chkThumbnail = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtThumbnailInterval = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkAll_IsHidden = New System.Windows.Forms.CheckBox
        Me.lblAudioStarttime = New System.Windows.Forms.Label
        Me.lblAuditestStatus = New System.Windows.Forms.Label
        Me.chkAudiotestStart = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAudiotestInterval = New System.Windows.Forms.TextBox
        Me.lblAuditestCounter = New System.Windows.Forms.Label
        Me.chkStudMonitor = New System.Windows.Forms.CheckBox
        Me.chkSessionCall = New System.Windows.Forms.CheckBox
        Me.chkAllCall = New System.Windows.Forms.CheckBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.chkRecordingMicVolume = New System.Windows.Forms.CheckBox
        Me.chkPlaybackVolume = New System.Windows.Forms.CheckBox
        Me.chkPlaybackMute = New System.Windows.Forms.CheckBox
        Me.lblMixerTestStep = New System.Windows.Forms.Label
        Me.txtMixerTestStep = New System.Windows.Forms.TextBox
        Me.lblMixerTestStartTime = New System.Windows.Forms.Label
        Me.chkMixerTest = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtMixerTestInterval = New System.Windows.Forms.TextBox
        Me.tmrStudAudioTest = New System.Windows.Forms.Timer(Me.components)
        Me.tmrThumbnailTest = New System.Windows.Forms.Timer(Me.components)
        Me.tmrResponseTest = New System.Windows.Forms.Timer(Me.components)
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.tmrMonitorViewTest = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMonitorViewDiscuss = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMixerTest = New System.Windows.Forms.Timer(Me.components)
        Me.tmrWebTest = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblPID = New System.Windows.Forms.Label
        Me.lblThreadsPercent = New System.Windows.Forms.Label
        Me.lblThreadsDiff = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.lblThreadsCur = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblThreadsStart = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.lblHandlesPercent = New System.Windows.Forms.Label
        Me.lblHandlesDiff = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblHandlesCur = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblHandlesStart = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.btnMemSet = New System.Windows.Forms.Button
        Me.lblMemPercent = New System.Windows.Forms.Label
        Me.lblMemDiff = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblMemCaption = New System.Windows.Forms.Label
        Me.lblMemCur = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblMemStart = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tmrMemory = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.gbActivityTest.SuspendLayout()
        Me.gbTracks.SuspendLayout()
        Me.gbFileType.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSession
        '
        Me.lblSession.AutoSize = True
        Me.lblSession.BackColor = System.Drawing.Color.Transparent
        Me.lblSession.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSession.Location = New System.Drawing.Point(24, 16)
        Me.lblSession.Name = "lblSession"
        Me.lblSession.Size = New System.Drawing.Size(63, 20)
        Me.lblSession.TabIndex = 1
        Me.lblSession.Text = "Label1"
        '
        'rtxtStuds
        '
        Me.rtxtStuds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxtStuds.Location = New System.Drawing.Point(24, 448)
        Me.rtxtStuds.Name = "rtxtStuds"
        Me.rtxtStuds.Size = New System.Drawing.Size(1008, 192)
        Me.rtxtStuds.TabIndex = 14
        Me.rtxtStuds.Text = ""
        Me.rtxtStuds.WordWrap = False
        '
        'lblStudCount
        '
        Me.lblStudCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStudCount.BackColor = System.Drawing.Color.Transparent
        Me.lblStudCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStudCount.Location = New System.Drawing.Point(128, 432)
        Me.lblStudCount.Name = "lblStudCount"
        Me.lblStudCount.Size = New System.Drawing.Size(529, 16)
        Me.lblStudCount.TabIndex = 13
        Me.lblStudCount.Text = "0"
        Me.lblStudCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(24, 432)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(568, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Students count:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Location = New System.Drawing.Point(24, 48)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(681, 368)
        Me.TabControl1.TabIndex = 15
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.gbActivityTest)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(673, 342)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Activity test"
        '
        'gbActivityTest
        '
        Me.gbActivityTest.Controls.Add(Me.txtInterrupt)
        Me.gbActivityTest.Controls.Add(Me.chkDiscard)
        Me.gbActivityTest.Controls.Add(Me.gbTracks)
        Me.gbActivityTest.Controls.Add(Me.gbFileType)
        Me.gbActivityTest.Controls.Add(Me.lnkCollectionFolder)
        Me.gbActivityTest.Controls.Add(Me.chkCollect)
        Me.gbActivityTest.Controls.Add(Me.Label5)
        Me.gbActivityTest.Controls.Add(Me.txtIntervalOFF)
        Me.gbActivityTest.Controls.Add(Me.lblActivityStarttime)
        Me.gbActivityTest.Controls.Add(Me.lblSesState)
        Me.gbActivityTest.Controls.Add(Me.chkStart)
        Me.gbActivityTest.Controls.Add(Me.txtInterval)
        Me.gbActivityTest.Controls.Add(Me.lblCurLoop)
        Me.gbActivityTest.Controls.Add(Me.lblMediaSource)
        Me.gbActivityTest.Controls.Add(Me.Label4)
        Me.gbActivityTest.Controls.Add(Me.chkRecProgTrack)
        Me.gbActivityTest.Controls.Add(Me.lblActivity)
        Me.gbActivityTest.Controls.Add(Me.chkStudTrack)
        Me.gbActivityTest.Controls.Add(Me.Label8)
        Me.gbActivityTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbActivityTest.Location = New System.Drawing.Point(16, 16)
        Me.gbActivityTest.Name = "gbActivityTest"
        Me.gbActivityTest.Size = New System.Drawing.Size(632, 320)
        Me.gbActivityTest.TabIndex = 5
        Me.gbActivityTest.TabStop = False
        Me.gbActivityTest.Text = "Activity test"
        '
        'txtInterrupt
        '
        Me.txtInterrupt.Enabled = False
        Me.txtInterrupt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInterrupt.Location = New System.Drawing.Point(304, 154)
        Me.txtInterrupt.Name = "txtInterrupt"
        Me.txtInterrupt.Size = New System.Drawing.Size(64, 20)
        Me.txtInterrupt.TabIndex = 40
        Me.txtInterrupt.Text = "30"
        Me.txtInterrupt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkDiscard
        '
        Me.chkDiscard.Checked = True
        Me.chkDiscard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDiscard.Enabled = False
        Me.chkDiscard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDiscard.Location = New System.Drawing.Point(32, 152)
        Me.chkDiscard.Name = "chkDiscard"
        Me.chkDiscard.Size = New System.Drawing.Size(560, 24)
        Me.chkDiscard.TabIndex = 39
        Me.chkDiscard.Text = "Discard rest of the collections if not collected in /s                             and continue the test"
        '
        'gbTracks
        '
        Me.gbTracks.Controls.Add(Me.chkCollectMasterTrack)
        Me.gbTracks.Controls.Add(Me.chkCollectStudTrack)
        Me.gbTracks.Enabled = False
        Me.gbTracks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTracks.Location = New System.Drawing.Point(368, 96)
        Me.gbTracks.Name = "gbTracks"
        Me.gbTracks.Size = New System.Drawing.Size(224, 48)
        Me.gbTracks.TabIndex = 38
        Me.gbTracks.TabStop = False
        Me.gbTracks.Text = "Collect tracks..."
        '
        'chkCollectMasterTrack
        '
        Me.chkCollectMasterTrack.Checked = True
        Me.chkCollectMasterTrack.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCollectMasterTrack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCollectMasterTrack.Location = New System.Drawing.Point(104, 24)
        Me.chkCollectMasterTrack.Name = "chkCollectMasterTrack"
        Me.chkCollectMasterTrack.Size = New System.Drawing.Size(88, 16)
        Me.chkCollectMasterTrack.TabIndex = 1
        Me.chkCollectMasterTrack.Text = "Master track"
        '
        'chkCollectStudTrack
        '
        Me.chkCollectStudTrack.Checked = True
        Me.chkCollectStudTrack.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCollectStudTrack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCollectStudTrack.Location = New System.Drawing.Point(8, 24)
        Me.chkCollectStudTrack.Name = "chkCollectStudTrack"
        Me.chkCollectStudTrack.Size = New System.Drawing.Size(96, 16)
        Me.chkCollectStudTrack.TabIndex = 0
        Me.chkCollectStudTrack.Text = "Student track"
        '
        'gbFileType
        '
        Me.gbFileType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFileType.Controls.Add(Me.rbVMA)
        Me.gbFileType.Controls.Add(Me.rbMff)
        Me.gbFileType.Controls.Add(Me.rbWav)
        Me.gbFileType.Controls.Add(Me.rbMP3)
        Me.gbFileType.Enabled = False
        Me.gbFileType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFileType.Location = New System.Drawing.Point(32, 96)
        Me.gbFileType.Name = "gbFileType"
        Me.gbFileType.Size = New System.Drawing.Size(296, 48)
        Me.gbFileType.TabIndex = 37
        Me.gbFileType.TabStop = False
        Me.gbFileType.Text = "Collect as ..."
        '
        'rbVMA
        '
        Me.rbVMA.Checked = True
        Me.rbVMA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbVMA.Location = New System.Drawing.Point(224, 24)
        Me.rbVMA.Name = "rbVMA"
        Me.rbVMA.Size = New System.Drawing.Size(64, 16)
        Me.rbVMA.TabIndex = 3
        Me.rbVMA.TabStop = True
        Me.rbVMA.Text = "WMA"
        '
        'rbMff
        '
        Me.rbMff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMff.Location = New System.Drawing.Point(8, 24)
        Me.rbMff.Name = "rbMff"
        Me.rbMff.Size = New System.Drawing.Size(64, 16)
        Me.rbMff.TabIndex = 2
        Me.rbMff.Text = "MFF"
        '
        'rbWav
        '
        Me.rbWav.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbWav.Location = New System.Drawing.Point(80, 24)
        Me.rbWav.Name = "rbWav"
        Me.rbWav.Size = New System.Drawing.Size(64, 16)
        Me.rbWav.TabIndex = 1
        Me.rbWav.Text = "WAV"
        '
        'rbMP3
        '
        Me.rbMP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbMP3.Location = New System.Drawing.Point(152, 24)
        Me.rbMP3.Name = "rbMP3"
        Me.rbMP3.Size = New System.Drawing.Size(64, 16)
        Me.rbMP3.TabIndex = 0
        Me.rbMP3.Text = "MP3"
        '
        'lnkCollectionFolder
        '
        Me.lnkCollectionFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkCollectionFolder.AutoSize = True
        Me.lnkCollectionFolder.Enabled = False
        Me.lnkCollectionFolder.Location = New System.Drawing.Point(320, 72)
        Me.lnkCollectionFolder.Name = "lnkCollectionFolder"
        Me.lnkCollectionFolder.Size = New System.Drawing.Size(42, 13)
        Me.lnkCollectionFolder.TabIndex = 32
        Me.lnkCollectionFolder.TabStop = True
        Me.lnkCollectionFolder.Text = "Folder"
        '
        'chkCollect
        '
        Me.chkCollect.Enabled = False
        Me.chkCollect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCollect.Location = New System.Drawing.Point(16, 64)
        Me.chkCollect.Name = "chkCollect"
        Me.chkCollect.Size = New System.Drawing.Size(296, 24)
        Me.chkCollect.TabIndex = 31
        Me.chkCollect.Text = "Collect student tracks with default settings       Folder: "
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 248)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "OFF/s"
        '
        'txtIntervalOFF
        '
        Me.txtIntervalOFF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIntervalOFF.Location = New System.Drawing.Point(64, 248)
        Me.txtIntervalOFF.Name = "txtIntervalOFF"
        Me.txtIntervalOFF.Size = New System.Drawing.Size(64, 20)
        Me.txtIntervalOFF.TabIndex = 29
        Me.txtIntervalOFF.Text = "10"
        Me.txtIntervalOFF.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblActivityStarttime
        '
        Me.lblActivityStarttime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivityStarttime.Location = New System.Drawing.Point(136, 288)
        Me.lblActivityStarttime.Name = "lblActivityStarttime"
        Me.lblActivityStarttime.Size = New System.Drawing.Size(264, 16)
        Me.lblActivityStarttime.TabIndex = 28
        Me.lblActivityStarttime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSesState
        '
        Me.lblSesState.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSesState.Location = New System.Drawing.Point(136, 224)
        Me.lblSesState.Name = "lblSesState"
        Me.lblSesState.Size = New System.Drawing.Size(144, 16)
        Me.lblSesState.TabIndex = 18
        Me.lblSesState.Text = "Session  ENDED"
        Me.lblSesState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkStart
        '
        Me.chkStart.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStart.Location = New System.Drawing.Point(16, 280)
        Me.chkStart.Name = "chkStart"
        Me.chkStart.Size = New System.Drawing.Size(96, 24)
        Me.chkStart.TabIndex = 17
        Me.chkStart.Text = "Start"
        Me.chkStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtInterval
        '
        Me.txtInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInterval.Location = New System.Drawing.Point(64, 224)
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(64, 20)
        Me.txtInterval.TabIndex = 15
        Me.txtInterval.Text = "10"
        Me.txtInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCurLoop
        '
        Me.lblCurLoop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurLoop.Location = New System.Drawing.Point(296, 224)
        Me.lblCurLoop.Name = "lblCurLoop"
        Me.lblCurLoop.Size = New System.Drawing.Size(136, 16)
        Me.lblCurLoop.TabIndex = 14
        Me.lblCurLoop.Text = "Current loop:   0"
        Me.lblCurLoop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMediaSource
        '
        Me.lblMediaSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMediaSource.Location = New System.Drawing.Point(96, 200)
        Me.lblMediaSource.Name = "lblMediaSource"
        Me.lblMediaSource.Size = New System.Drawing.Size(192, 16)
        Me.lblMediaSource.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Media source:"
        '
        'chkRecProgTrack
        '
        Me.chkRecProgTrack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRecProgTrack.Location = New System.Drawing.Point(168, 40)
        Me.chkRecProgTrack.Name = "chkRecProgTrack"
        Me.chkRecProgTrack.Size = New System.Drawing.Size(136, 24)
        Me.chkRecProgTrack.TabIndex = 8
        Me.chkRecProgTrack.Text = "Record program track"
        '
        'lblActivity
        '
        Me.lblActivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivity.Location = New System.Drawing.Point(16, 24)
        Me.lblActivity.Name = "lblActivity"
        Me.lblActivity.Size = New System.Drawing.Size(272, 16)
        Me.lblActivity.TabIndex = 7
        Me.lblActivity.Text = "Activity"
        '
        'chkStudTrack
        '
        Me.chkStudTrack.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStudTrack.Location = New System.Drawing.Point(16, 40)
        Me.chkStudTrack.Name = "chkStudTrack"
        Me.chkStudTrack.Size = New System.Drawing.Size(136, 24)
        Me.chkStudTrack.TabIndex = 5
        Me.chkStudTrack.Text = "Record student track"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 224)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "ON/s"
        '
        'TabPage8
        '
        Me.TabPage8.BackColor = System.Drawing.Color.White
        Me.TabPage8.Controls.Add(Me.lblUtilLoop)
        Me.TabPage8.Controls.Add(Me.chkWebSession)
        Me.TabPage8.Controls.Add(Me.chkWebMaster)
        Me.TabPage8.Controls.Add(Me.lblUtilStatus)
        Me.TabPage8.Controls.Add(Me.lblWebTestStartTime)
        Me.TabPage8.Controls.Add(Me.btnUtilSingleTest)
        Me.TabPage8.Controls.Add(Me.chkUtil)
        Me.TabPage8.Controls.Add(Me.Label12)
        Me.TabPage8.Controls.Add(Me.txtWebInterval)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(673, 342)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Utils"
        '
        'lblUtilLoop
        '
        Me.lblUtilLoop.Location = New System.Drawing.Point(408, 232)
        Me.lblUtilLoop.Name = "lblUtilLoop"
        Me.lblUtilLoop.Size = New System.Drawing.Size(208, 16)
        Me.lblUtilLoop.TabIndex = 49
        Me.lblUtilLoop.Text = "Loop: "
        '
        'chkWebSession
        '
        Me.chkWebSession.Location = New System.Drawing.Point(32, 56)
        Me.chkWebSession.Name = "chkWebSession"
        Me.chkWebSession.Size = New System.Drawing.Size(192, 24)
        Me.chkWebSession.TabIndex = 44
        Me.chkWebSession.Text = "Session browser test"
        '
        'chkWebMaster
        '
        Me.chkWebMaster.Location = New System.Drawing.Point(32, 32)
        Me.chkWebMaster.Name = "chkWebMaster"
        Me.chkWebMaster.Size = New System.Drawing.Size(192, 24)
        Me.chkWebMaster.TabIndex = 43
        Me.chkWebMaster.Text = "Master browser test"
        '
        'lblUtilStatus
        '
        Me.lblUtilStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUtilStatus.Location = New System.Drawing.Point(160, 224)
        Me.lblUtilStatus.Name = "lblUtilStatus"
        Me.lblUtilStatus.Size = New System.Drawing.Size(224, 24)
        Me.lblUtilStatus.TabIndex = 42
        Me.lblUtilStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWebTestStartTime
        '
        Me.lblWebTestStartTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWebTestStartTime.Location = New System.Drawing.Point(160, 264)
        Me.lblWebTestStartTime.Name = "lblWebTestStartTime"
        Me.lblWebTestStartTime.Size = New System.Drawing.Size(352, 24)
        Me.lblWebTestStartTime.TabIndex = 33
        Me.lblWebTestStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUtilSingleTest
        '
        Me.btnUtilSingleTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUtilSingleTest.Location = New System.Drawing.Point(32, 296)
        Me.btnUtilSingleTest.Name = "btnUtilSingleTest"
        Me.btnUtilSingleTest.Size = New System.Drawing.Size(96, 24)
        Me.btnUtilSingleTest.TabIndex = 32
        Me.btnUtilSingleTest.Text = "Single test"
        '
        'chkUtil
        '
        Me.chkUtil.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUtil.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkUtil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUtil.Location = New System.Drawing.Point(32, 264)
        Me.chkUtil.Name = "chkUtil"
        Me.chkUtil.Size = New System.Drawing.Size(96, 24)
        Me.chkUtil.TabIndex = 31
        Me.chkUtil.Text = "Start"
        Me.chkUtil.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(32, 216)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Interval / s"
        '
        'txtWebInterval
        '
        Me.txtWebInterval.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtWebInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWebInterval.Location = New System.Drawing.Point(32, 232)
        Me.txtWebInterval.Name = "txtWebInterval"
        Me.txtWebInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtWebInterval.TabIndex = 29
        Me.txtWebInterval.Text = "10"
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.White
        Me.TabPage5.Controls.Add(Me.Button1)
        Me.TabPage5.Controls.Add(Me.btnUserInfo)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(673, 342)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "User info"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(32, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Log every user's  info"
        '
        'btnUserInfo
        '
        Me.btnUserInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUserInfo.Location = New System.Drawing.Point(32, 32)
        Me.btnUserInfo.Name = "btnUserInfo"
        Me.btnUserInfo.Size = New System.Drawing.Size(136, 32)
        Me.btnUserInfo.TabIndex = 0
        Me.btnUserInfo.Text = "Log session user's  info"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.White
        Me.TabPage6.Controls.Add(Me.GroupBox4)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(673, 342)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "MonitorView test"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkMonitorClose)
        Me.GroupBox4.Controls.Add(Me.chkMonitorViewDiscuss)
        Me.GroupBox4.Controls.Add(Me.lblMonitorTestStarttime)
        Me.GroupBox4.Controls.Add(Me.lblMonitorViewTestStatus)
        Me.GroupBox4.Controls.Add(Me.chkMonitorViewTestStart)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.txtMonitorViewInterval)
        Me.GroupBox4.Controls.Add(Me.lblMonitorViewTestCounter)
        Me.GroupBox4.Controls.Add(Me.lnkSnapshotInterval)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(504, 240)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "MonitorView test"
        '
        'chkMonitorClose
        '
        Me.chkMonitorClose.AutoSize = True
        Me.chkMonitorClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonitorClose.Location = New System.Drawing.Point(24, 83)
        Me.chkMonitorClose.Name = "chkMonitorClose"
        Me.chkMonitorClose.Size = New System.Drawing.Size(195, 17)
        Me.chkMonitorClose.TabIndex = 37
        Me.chkMonitorClose.Text = "Monitor next student without closing"
        Me.chkMonitorClose.UseVisualStyleBackColor = True
        '
        'chkMonitorViewDiscuss
        '
        Me.chkMonitorViewDiscuss.Checked = True
        Me.chkMonitorViewDiscuss.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonitorViewDiscuss.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonitorViewDiscuss.Location = New System.Drawing.Point(24, 112)
        Me.chkMonitorViewDiscuss.Name = "chkMonitorViewDiscuss"
        Me.chkMonitorViewDiscuss.Size = New System.Drawing.Size(336, 16)
        Me.chkMonitorViewDiscuss.TabIndex = 36
        Me.chkMonitorViewDiscuss.Text = "Discuss with student (1/2 of the Interval)"
        '
        'lblMonitorTestStarttime
        '
        Me.lblMonitorTestStarttime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonitorTestStarttime.Location = New System.Drawing.Point(248, 200)
        Me.lblMonitorTestStarttime.Name = "lblMonitorTestStarttime"
        Me.lblMonitorTestStarttime.Size = New System.Drawing.Size(232, 16)
        Me.lblMonitorTestStarttime.TabIndex = 35
        Me.lblMonitorTestStarttime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMonitorViewTestStatus
        '
        Me.lblMonitorViewTestStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonitorViewTestStatus.Location = New System.Drawing.Point(144, 160)
        Me.lblMonitorViewTestStatus.Name = "lblMonitorViewTestStatus"
        Me.lblMonitorViewTestStatus.Size = New System.Drawing.Size(256, 24)
        Me.lblMonitorViewTestStatus.TabIndex = 34
        Me.lblMonitorViewTestStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkMonitorViewTestStart
        '
        Me.chkMonitorViewTestStart.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMonitorViewTestStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonitorViewTestStart.Location = New System.Drawing.Point(24, 192)
        Me.chkMonitorViewTestStart.Name = "chkMonitorViewTestStart"
        Me.chkMonitorViewTestStart.Size = New System.Drawing.Size(96, 24)
        Me.chkMonitorViewTestStart.TabIndex = 33
        Me.chkMonitorViewTestStart.Text = "Start"
        Me.chkMonitorViewTestStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(24, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "Interval / s"
        '
        'txtMonitorViewInterval
        '
        Me.txtMonitorViewInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMonitorViewInterval.Location = New System.Drawing.Point(24, 160)
        Me.txtMonitorViewInterval.Name = "txtMonitorViewInterval"
        Me.txtMonitorViewInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtMonitorViewInterval.TabIndex = 31
        Me.txtMonitorViewInterval.Text = "6"
        '
        'lblMonitorViewTestCounter
        '
        Me.lblMonitorViewTestCounter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonitorViewTestCounter.Location = New System.Drawing.Point(144, 200)
        Me.lblMonitorViewTestCounter.Name = "lblMonitorViewTestCounter"
        Me.lblMonitorViewTestCounter.Size = New System.Drawing.Size(104, 16)
        Me.lblMonitorViewTestCounter.TabIndex = 30
        Me.lblMonitorViewTestCounter.Text = "Current loop:  0"
        Me.lblMonitorViewTestCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lnkSnapshotInterval
        '
        Me.lnkSnapshotInterval.AutoSize = True
        Me.lnkSnapshotInterval.Location = New System.Drawing.Point(24, 40)
        Me.lnkSnapshotInterval.Name = "lnkSnapshotInterval"
        Me.lnkSnapshotInterval.Size = New System.Drawing.Size(120, 13)
        Me.lnkSnapshotInterval.TabIndex = 11
        Me.lnkSnapshotInterval.TabStop = True
        Me.lnkSnapshotInterval.Text = "lnkSnapshotInterval"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(673, 342)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Response test"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lblResponseStarttime)
        Me.GroupBox3.Controls.Add(Me.lblTestFile)
        Me.GroupBox3.Controls.Add(Me.btnTestResponse)
        Me.GroupBox3.Controls.Add(Me.txtResponse)
        Me.GroupBox3.Controls.Add(Me.chkPlayerResponse)
        Me.GroupBox3.Controls.Add(Me.chkPropertyResponse)
        Me.GroupBox3.Controls.Add(Me.chkResponseTest)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.txtRespnseInterval)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(641, 304)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Student response test"
        '
        'lblResponseStarttime
        '
        Me.lblResponseStarttime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResponseStarttime.Location = New System.Drawing.Point(136, 224)
        Me.lblResponseStarttime.Name = "lblResponseStarttime"
        Me.lblResponseStarttime.Size = New System.Drawing.Size(352, 24)
        Me.lblResponseStarttime.TabIndex = 27
        Me.lblResponseStarttime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTestFile
        '
        Me.lblTestFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestFile.Location = New System.Drawing.Point(136, 32)
        Me.lblTestFile.Name = "lblTestFile"
        Me.lblTestFile.Size = New System.Drawing.Size(352, 16)
        Me.lblTestFile.TabIndex = 26
        Me.lblTestFile.Text = "No file selected"
        '
        'btnTestResponse
        '
        Me.btnTestResponse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestResponse.Location = New System.Drawing.Point(136, 256)
        Me.btnTestResponse.Name = "btnTestResponse"
        Me.btnTestResponse.Size = New System.Drawing.Size(88, 24)
        Me.btnTestResponse.TabIndex = 25
        Me.btnTestResponse.Text = "Single test"
        '
        'txtResponse
        '
        Me.txtResponse.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResponse.Location = New System.Drawing.Point(8, 64)
        Me.txtResponse.Multiline = True
        Me.txtResponse.Name = "txtResponse"
        Me.txtResponse.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResponse.Size = New System.Drawing.Size(624, 136)
        Me.txtResponse.TabIndex = 24
        '
        'chkPlayerResponse
        '
        Me.chkPlayerResponse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPlayerResponse.Location = New System.Drawing.Point(16, 32)
        Me.chkPlayerResponse.Name = "chkPlayerResponse"
        Me.chkPlayerResponse.Size = New System.Drawing.Size(112, 16)
        Me.chkPlayerResponse.TabIndex = 23
        Me.chkPlayerResponse.Text = "Player response"
        '
        'chkPropertyResponse
        '
        Me.chkPropertyResponse.Checked = True
        Me.chkPropertyResponse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPropertyResponse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPropertyResponse.Location = New System.Drawing.Point(16, 16)
        Me.chkPropertyResponse.Name = "chkPropertyResponse"
        Me.chkPropertyResponse.Size = New System.Drawing.Size(128, 16)
        Me.chkPropertyResponse.TabIndex = 22
        Me.chkPropertyResponse.Text = "Property response"
        '
        'chkResponseTest
        '
        Me.chkResponseTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkResponseTest.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkResponseTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResponseTest.Location = New System.Drawing.Point(16, 256)
        Me.chkResponseTest.Name = "chkResponseTest"
        Me.chkResponseTest.Size = New System.Drawing.Size(96, 24)
        Me.chkResponseTest.TabIndex = 21
        Me.chkResponseTest.Text = "Start"
        Me.chkResponseTest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Interval / s"
        '
        'txtRespnseInterval
        '
        Me.txtRespnseInterval.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtRespnseInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRespnseInterval.Location = New System.Drawing.Point(16, 224)
        Me.txtRespnseInterval.Name = "txtRespnseInterval"
        Me.txtRespnseInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtRespnseInterval.TabIndex = 19
        Me.txtRespnseInterval.Text = "3"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(673, 342)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Thumbnail test"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblThumbStarttime)
        Me.GroupBox1.Controls.Add(Me.btnThumbtest)
        Me.GroupBox1.Controls.Add(Me.lblThumbNailStatus)
        Me.GroupBox1.Controls.Add(Me.txtThumbNail)
        Me.GroupBox1.Controls.Add(Me.chkThumbnail)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtThumbnailInterval)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(640, 312)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thumbnail test"
        '
        'lblThumbStarttime
        '
        Me.lblThumbStarttime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThumbStarttime.Location = New System.Drawing.Point(136, 240)
        Me.lblThumbStarttime.Name = "lblThumbStarttime"
        Me.lblThumbStarttime.Size = New System.Drawing.Size(352, 24)
        Me.lblThumbStarttime.TabIndex = 28
        Me.lblThumbStarttime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnThumbtest
        '
        Me.btnThumbtest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnThumbtest.Location = New System.Drawing.Point(136, 272)
        Me.btnThumbtest.Name = "btnThumbtest"
        Me.btnThumbtest.Size = New System.Drawing.Size(88, 24)
        Me.btnThumbtest.TabIndex = 27
        Me.btnThumbtest.Text = "Single test"
        '
        'lblThumbNailStatus
        '
        Me.lblThumbNailStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThumbNailStatus.Location = New System.Drawing.Point(240, 280)
        Me.lblThumbNailStatus.Name = "lblThumbNailStatus"
        Me.lblThumbNailStatus.Size = New System.Drawing.Size(256, 16)
        Me.lblThumbNailStatus.TabIndex = 26
        Me.lblThumbNailStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtThumbNail
        '
        Me.txtThumbNail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtThumbNail.Location = New System.Drawing.Point(8, 16)
        Me.txtThumbNail.Multiline = True
        Me.txtThumbNail.Name = "txtThumbNail"
        Me.txtThumbNail.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtThumbNail.Size = New System.Drawing.Size(624, 184)
        Me.txtThumbNail.TabIndex = 25
        '
        'chkThumbnail
        '
        Me.chkThumbnail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkThumbnail.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkThumbnail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThumbnail.Location = New System.Drawing.Point(16, 272)
        Me.chkThumbnail.Name = "chkThumbnail"
        Me.chkThumbnail.Size = New System.Drawing.Size(96, 24)
        Me.chkThumbnail.TabIndex = 21
        Me.chkThumbnail.Text = "Start"
        Me.chkThumbnail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 224)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Interval / s"
        '
        'txtThumbnailInterval
        '
        Me.txtThumbnailInterval.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtThumbnailInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThumbnailInterval.Location = New System.Drawing.Point(16, 240)
        Me.txtThumbnailInterval.Name = "txtThumbnailInterval"
        Me.txtThumbnailInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtThumbnailInterval.TabIndex = 19
        Me.txtThumbnailInterval.Text = "10"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(673, 342)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Audio test"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkAll_IsHidden)
        Me.GroupBox2.Controls.Add(Me.lblAudioStarttime)
        Me.GroupBox2.Controls.Add(Me.lblAuditestStatus)
        Me.GroupBox2.Controls.Add(Me.chkAudiotestStart)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtAudiotestInterval)
        Me.GroupBox2.Controls.Add(Me.lblAuditestCounter)
        Me.GroupBox2.Controls.Add(Me.chkStudMonitor)
        Me.GroupBox2.Controls.Add(Me.chkSessionCall)
        Me.GroupBox2.Controls.Add(Me.chkAllCall)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(480, 232)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Audio test"
        '
        'chkAll_IsHidden
        '
        Me.chkAll_IsHidden.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAll_IsHidden.Location = New System.Drawing.Point(16, 96)
        Me.chkAll_IsHidden.Name = "chkAll_IsHidden"
        Me.chkAll_IsHidden.Size = New System.Drawing.Size(224, 16)
        Me.chkAll_IsHidden.TabIndex = 30
        Me.chkAll_IsHidden.Text = "All is_hidden property test"
        '
        'lblAudioStarttime
        '
        Me.lblAudioStarttime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudioStarttime.Location = New System.Drawing.Point(240, 192)
        Me.lblAudioStarttime.Name = "lblAudioStarttime"
        Me.lblAudioStarttime.Size = New System.Drawing.Size(232, 16)
        Me.lblAudioStarttime.TabIndex = 29
        Me.lblAudioStarttime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAuditestStatus
        '
        Me.lblAuditestStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuditestStatus.Location = New System.Drawing.Point(136, 152)
        Me.lblAuditestStatus.Name = "lblAuditestStatus"
        Me.lblAuditestStatus.Size = New System.Drawing.Size(256, 24)
        Me.lblAuditestStatus.TabIndex = 22
        Me.lblAuditestStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkAudiotestStart
        '
        Me.chkAudiotestStart.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkAudiotestStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAudiotestStart.Location = New System.Drawing.Point(16, 184)
        Me.chkAudiotestStart.Name = "chkAudiotestStart"
        Me.chkAudiotestStart.Size = New System.Drawing.Size(96, 24)
        Me.chkAudiotestStart.TabIndex = 21
        Me.chkAudiotestStart.Text = "Start"
        Me.chkAudiotestStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Interval / s"
        '
        'txtAudiotestInterval
        '
        Me.txtAudiotestInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAudiotestInterval.Location = New System.Drawing.Point(16, 152)
        Me.txtAudiotestInterval.Name = "txtAudiotestInterval"
        Me.txtAudiotestInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtAudiotestInterval.TabIndex = 19
        Me.txtAudiotestInterval.Text = "5"
        '
        'lblAuditestCounter
        '
        Me.lblAuditestCounter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuditestCounter.Location = New System.Drawing.Point(136, 192)
        Me.lblAuditestCounter.Name = "lblAuditestCounter"
        Me.lblAuditestCounter.Size = New System.Drawing.Size(104, 16)
        Me.lblAuditestCounter.TabIndex = 18
        Me.lblAuditestCounter.Text = "Current loop:  0"
        Me.lblAuditestCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkStudMonitor
        '
        Me.chkStudMonitor.Checked = True
        Me.chkStudMonitor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStudMonitor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStudMonitor.Location = New System.Drawing.Point(16, 64)
        Me.chkStudMonitor.Name = "chkStudMonitor"
        Me.chkStudMonitor.Size = New System.Drawing.Size(224, 16)
        Me.chkStudMonitor.TabIndex = 2
        Me.chkStudMonitor.Text = "Student monitor and discuss test"
        '
        'chkSessionCall
        '
        Me.chkSessionCall.Checked = True
        Me.chkSessionCall.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSessionCall.Enabled = False
        Me.chkSessionCall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSessionCall.Location = New System.Drawing.Point(16, 48)
        Me.chkSessionCall.Name = "chkSessionCall"
        Me.chkSessionCall.Size = New System.Drawing.Size(224, 16)
        Me.chkSessionCall.TabIndex = 1
        Me.chkSessionCall.Text = "Session Call test"
        '
        'chkAllCall
        '
        Me.chkAllCall.Checked = True
        Me.chkAllCall.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllCall.Enabled = False
        Me.chkAllCall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllCall.Location = New System.Drawing.Point(16, 32)
        Me.chkAllCall.Name = "chkAllCall"
        Me.chkAllCall.Size = New System.Drawing.Size(224, 16)
        Me.chkAllCall.TabIndex = 0
        Me.chkAllCall.Text = "AllCall test"
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.White
        Me.TabPage7.Controls.Add(Me.GroupBox5)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(673, 342)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Mixer test"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkRecordingMicVolume)
        Me.GroupBox5.Controls.Add(Me.chkPlaybackVolume)
        Me.GroupBox5.Controls.Add(Me.chkPlaybackMute)
        Me.GroupBox5.Controls.Add(Me.lblMixerTestStep)
        Me.GroupBox5.Controls.Add(Me.txtMixerTestStep)
        Me.GroupBox5.Controls.Add(Me.lblMixerTestStartTime)
        Me.GroupBox5.Controls.Add(Me.chkMixerTest)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.txtMixerTestInterval)
        Me.GroupBox5.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(520, 288)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Mixer test"
        '
        'chkRecordingMicVolume
        '
        Me.chkRecordingMicVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRecordingMicVolume.Location = New System.Drawing.Point(16, 96)
        Me.chkRecordingMicVolume.Name = "chkRecordingMicVolume"
        Me.chkRecordingMicVolume.Size = New System.Drawing.Size(160, 16)
        Me.chkRecordingMicVolume.TabIndex = 43
        Me.chkRecordingMicVolume.Text = "Recording Mic Volume test"
        '
        'chkPlaybackVolume
        '
        Me.chkPlaybackVolume.Checked = True
        Me.chkPlaybackVolume.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPlaybackVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPlaybackVolume.Location = New System.Drawing.Point(16, 40)
        Me.chkPlaybackVolume.Name = "chkPlaybackVolume"
        Me.chkPlaybackVolume.Size = New System.Drawing.Size(160, 16)
        Me.chkPlaybackVolume.TabIndex = 42
        Me.chkPlaybackVolume.Text = "Playback Volume test"
        '
        'chkPlaybackMute
        '
        Me.chkPlaybackMute.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPlaybackMute.Location = New System.Drawing.Point(16, 64)
        Me.chkPlaybackMute.Name = "chkPlaybackMute"
        Me.chkPlaybackMute.Size = New System.Drawing.Size(160, 16)
        Me.chkPlaybackMute.TabIndex = 41
        Me.chkPlaybackMute.Text = "Playback Mute test"
        '
        'lblMixerTestStep
        '
        Me.lblMixerTestStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMixerTestStep.Location = New System.Drawing.Point(136, 168)
        Me.lblMixerTestStep.Name = "lblMixerTestStep"
        Me.lblMixerTestStep.Size = New System.Drawing.Size(88, 16)
        Me.lblMixerTestStep.TabIndex = 40
        Me.lblMixerTestStep.Text = "Step (1-50)"
        '
        'txtMixerTestStep
        '
        Me.txtMixerTestStep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMixerTestStep.Location = New System.Drawing.Point(136, 184)
        Me.txtMixerTestStep.Name = "txtMixerTestStep"
        Me.txtMixerTestStep.Size = New System.Drawing.Size(96, 20)
        Me.txtMixerTestStep.TabIndex = 39
        Me.txtMixerTestStep.Text = "10"
        '
        'lblMixerTestStartTime
        '
        Me.lblMixerTestStartTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMixerTestStartTime.Location = New System.Drawing.Point(136, 224)
        Me.lblMixerTestStartTime.Name = "lblMixerTestStartTime"
        Me.lblMixerTestStartTime.Size = New System.Drawing.Size(264, 16)
        Me.lblMixerTestStartTime.TabIndex = 38
        Me.lblMixerTestStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkMixerTest
        '
        Me.chkMixerTest.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMixerTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMixerTest.Location = New System.Drawing.Point(16, 216)
        Me.chkMixerTest.Name = "chkMixerTest"
        Me.chkMixerTest.Size = New System.Drawing.Size(96, 24)
        Me.chkMixerTest.TabIndex = 36
        Me.chkMixerTest.Text = "Start"
        Me.chkMixerTest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 168)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Interval / ms"
        '
        'txtMixerTestInterval
        '
        Me.txtMixerTestInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMixerTestInterval.Location = New System.Drawing.Point(16, 184)
        Me.txtMixerTestInterval.Name = "txtMixerTestInterval"
        Me.txtMixerTestInterval.Size = New System.Drawing.Size(96, 20)
        Me.txtMixerTestInterval.TabIndex = 34
        Me.txtMixerTestInterval.Text = "300"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.Location = New System.Drawing.Point(976, 24)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(64, 16)
        Me.LinkLabel1.TabIndex = 16
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Open log"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblPID)
        Me.Panel1.Controls.Add(Me.lblThreadsPercent)
        Me.Panel1.Controls.Add(Me.lblThreadsDiff)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.lblThreadsCur)
        Me.Panel1.Controls.Add(Me.Label24)
        Me.Panel1.Controls.Add(Me.lblThreadsStart)
        Me.Panel1.Controls.Add(Me.Label26)
        Me.Panel1.Controls.Add(Me.lblHandlesPercent)
        Me.Panel1.Controls.Add(Me.lblHandlesDiff)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.lblHandlesCur)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.lblHandlesStart)
        Me.Panel1.Controls.Add(Me.Label22)
        Me.Panel1.Controls.Add(Me.btnMemSet)
        Me.Panel1.Controls.Add(Me.lblMemPercent)
        Me.Panel1.Controls.Add(Me.lblMemDiff)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.lblMemCaption)
        Me.Panel1.Controls.Add(Me.lblMemCur)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.lblMemStart)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(722, 70)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(310, 346)
        Me.Panel1.TabIndex = 17
        '
        'lblPID
        '
        Me.lblPID.AutoSize = True
        Me.lblPID.BackColor = System.Drawing.Color.NavajoWhite
        Me.lblPID.Location = New System.Drawing.Point(3, 323)
        Me.lblPID.Name = "lblPID"
        Me.lblPID.Size = New System.Drawing.Size(36, 13)
        Me.lblPID.TabIndex = 25
        Me.lblPID.Text = "PID: "
        '
        'lblThreadsPercent
        '
        Me.lblThreadsPercent.AutoSize = True
        Me.lblThreadsPercent.Location = New System.Drawing.Point(241, 287)
        Me.lblThreadsPercent.Name = "lblThreadsPercent"
        Me.lblThreadsPercent.Size = New System.Drawing.Size(16, 13)
        Me.lblThreadsPercent.TabIndex = 24
        Me.lblThreadsPercent.Text = "%"
        '
        'lblThreadsDiff
        '
        Me.lblThreadsDiff.AutoSize = True
        Me.lblThreadsDiff.BackColor = System.Drawing.Color.White
        Me.lblThreadsDiff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThreadsDiff.Location = New System.Drawing.Point(94, 287)
        Me.lblThreadsDiff.Name = "lblThreadsDiff"
        Me.lblThreadsDiff.Size = New System.Drawing.Size(16, 13)
        Me.lblThreadsDiff.TabIndex = 23
        Me.lblThreadsDiff.Text = "---"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 287)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(31, 13)
        Me.Label19.TabIndex = 22
        Me.Label19.Text = "Diff:"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label21.Location = New System.Drawing.Point(3, 219)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(303, 13)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "Threads"
        '
        'lblThreadsCur
        '
        Me.lblThreadsCur.AutoSize = True
        Me.lblThreadsCur.BackColor = System.Drawing.Color.White
        Me.lblThreadsCur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThreadsCur.Location = New System.Drawing.Point(94, 268)
        Me.lblThreadsCur.Name = "lblThreadsCur"
        Me.lblThreadsCur.Size = New System.Drawing.Size(16, 13)
        Me.lblThreadsCur.TabIndex = 20
        Me.lblThreadsCur.Text = "---"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(3, 268)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(52, 13)
        Me.Label24.TabIndex = 19
        Me.Label24.Text = "Current:"
        '
        'lblThreadsStart
        '
        Me.lblThreadsStart.AutoSize = True
        Me.lblThreadsStart.BackColor = System.Drawing.Color.White
        Me.lblThreadsStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThreadsStart.Location = New System.Drawing.Point(94, 247)
        Me.lblThreadsStart.Name = "lblThreadsStart"
        Me.lblThreadsStart.Size = New System.Drawing.Size(16, 13)
        Me.lblThreadsStart.TabIndex = 18
        Me.lblThreadsStart.Text = "---"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(3, 247)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(73, 13)
        Me.Label26.TabIndex = 17
        Me.Label26.Text = "Start value:"
        '
        'lblHandlesPercent
        '
        Me.lblHandlesPercent.AutoSize = True
        Me.lblHandlesPercent.Location = New System.Drawing.Point(241, 186)
        Me.lblHandlesPercent.Name = "lblHandlesPercent"
        Me.lblHandlesPercent.Size = New System.Drawing.Size(16, 13)
        Me.lblHandlesPercent.TabIndex = 16
        Me.lblHandlesPercent.Text = "%"
        '
        'lblHandlesDiff
        '
        Me.lblHandlesDiff.AutoSize = True
        Me.lblHandlesDiff.BackColor = System.Drawing.Color.White
        Me.lblHandlesDiff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHandlesDiff.Location = New System.Drawing.Point(94, 186)
        Me.lblHandlesDiff.Name = "lblHandlesDiff"
        Me.lblHandlesDiff.Size = New System.Drawing.Size(16, 13)
        Me.lblHandlesDiff.TabIndex = 15
        Me.lblHandlesDiff.Text = "---"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 186)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(31, 13)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "Diff:"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label18.Location = New System.Drawing.Point(3, 122)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(303, 13)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "Handles"
        '
        'lblHandlesCur
        '
        Me.lblHandlesCur.AutoSize = True
        Me.lblHandlesCur.BackColor = System.Drawing.Color.White
        Me.lblHandlesCur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHandlesCur.Location = New System.Drawing.Point(94, 167)
        Me.lblHandlesCur.Name = "lblHandlesCur"
        Me.lblHandlesCur.Size = New System.Drawing.Size(16, 13)
        Me.lblHandlesCur.TabIndex = 12
        Me.lblHandlesCur.Text = "---"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(3, 167)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(52, 13)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = "Current:"
        '
        'lblHandlesStart
        '
        Me.lblHandlesStart.AutoSize = True
        Me.lblHandlesStart.BackColor = System.Drawing.Color.White
        Me.lblHandlesStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHandlesStart.Location = New System.Drawing.Point(94, 146)
        Me.lblHandlesStart.Name = "lblHandlesStart"
        Me.lblHandlesStart.Size = New System.Drawing.Size(16, 13)
        Me.lblHandlesStart.TabIndex = 10
        Me.lblHandlesStart.Text = "---"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(3, 146)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(73, 13)
        Me.Label22.TabIndex = 9
        Me.Label22.Text = "Start value:"
        '
        'btnMemSet
        '
        Me.btnMemSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMemSet.Location = New System.Drawing.Point(157, 315)
        Me.btnMemSet.Name = "btnMemSet"
        Me.btnMemSet.Size = New System.Drawing.Size(149, 21)
        Me.btnMemSet.TabIndex = 8
        Me.btnMemSet.Text = "Reset to current values"
        Me.btnMemSet.UseVisualStyleBackColor = True
        '
        'lblMemPercent
        '
        Me.lblMemPercent.AutoSize = True
        Me.lblMemPercent.Location = New System.Drawing.Point(241, 80)
        Me.lblMemPercent.Name = "lblMemPercent"
        Me.lblMemPercent.Size = New System.Drawing.Size(16, 13)
        Me.lblMemPercent.TabIndex = 7
        Me.lblMemPercent.Text = "%"
        '
        'lblMemDiff
        '
        Me.lblMemDiff.AutoSize = True
        Me.lblMemDiff.BackColor = System.Drawing.Color.White
        Me.lblMemDiff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemDiff.Location = New System.Drawing.Point(94, 80)
        Me.lblMemDiff.Name = "lblMemDiff"
        Me.lblMemDiff.Size = New System.Drawing.Size(16, 13)
        Me.lblMemDiff.TabIndex = 6
        Me.lblMemDiff.Text = "---"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 80)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(31, 13)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "Diff:"
        '
        'lblMemCaption
        '
        Me.lblMemCaption.BackColor = System.Drawing.Color.NavajoWhite
        Me.lblMemCaption.Location = New System.Drawing.Point(3, 16)
        Me.lblMemCaption.Name = "lblMemCaption"
        Me.lblMemCaption.Size = New System.Drawing.Size(303, 13)
        Me.lblMemCaption.TabIndex = 4
        Me.lblMemCaption.Text = "Mem"
        '
        'lblMemCur
        '
        Me.lblMemCur.AutoSize = True
        Me.lblMemCur.BackColor = System.Drawing.Color.White
        Me.lblMemCur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemCur.Location = New System.Drawing.Point(94, 61)
        Me.lblMemCur.Name = "lblMemCur"
        Me.lblMemCur.Size = New System.Drawing.Size(16, 13)
        Me.lblMemCur.TabIndex = 3
        Me.lblMemCur.Text = "---"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Current:"
        '
        'lblMemStart
        '
        Me.lblMemStart.AutoSize = True
        Me.lblMemStart.BackColor = System.Drawing.Color.White
        Me.lblMemStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMemStart.Location = New System.Drawing.Point(94, 40)
        Me.lblMemStart.Name = "lblMemStart"
        Me.lblMemStart.Size = New System.Drawing.Size(16, 13)
        Me.lblMemStart.TabIndex = 1
        Me.lblMemStart.Text = "---"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Start value:"
        '
        'tmrMemory
        '
        Me.tmrMemory.Interval = 1000
        '
        'frmSystemTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1056, 662)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.rtxtStuds)
        Me.Controls.Add(Me.lblStudCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblSession)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSystemTest"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  System tests  "
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.gbActivityTest.ResumeLayout(False)
        Me.gbActivityTest.PerformLayout()
        Me.gbTracks.ResumeLayout(False)
        Me.gbFileType.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
