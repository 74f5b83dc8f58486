Namespace BrandPridelio

Partial Class frmBrand
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If

            If Me.CurrentBrand IsNot Nothing Then
                Me.CurrentBrand.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents _ilstTabButtonGray As System.Windows.Forms.ImageList
    Private WithEvents _ilstListViewIcons As System.Windows.Forms.ImageList
    Private WithEvents _ilstExpandCollapse As System.Windows.Forms.ImageList
    Private WithEvents _ilstSesFiles As System.Windows.Forms.ImageList
    Private WithEvents _ilistButton_STS_150_20 As System.Windows.Forms.ImageList
    Private WithEvents _ilstButton75_20 As System.Windows.Forms.ImageList
    Private WithEvents _picStudVolumeBG As System.Windows.Forms.PictureBox

    Private components As System.ComponentModel.IContainer

    Private WithEvents _ilstStudRecIcons As System.Windows.Forms.ImageList
    Private WithEvents _ilstStudHelp As System.Windows.Forms.ImageList
    Private WithEvents _ilstSelectionIcons As System.Windows.Forms.ImageList
    Private WithEvents _ilstButtonIcons As System.Windows.Forms.ImageList
    Private WithEvents _ilstStudFailure As System.Windows.Forms.ImageList
    Private WithEvents _picThumbNail As System.Windows.Forms.PictureBox
    Private WithEvents _ilstStudPC As System.Windows.Forms.ImageList
    Private WithEvents _ilstStudSource As System.Windows.Forms.ImageList
    Private WithEvents _ilstButton50_20 As System.Windows.Forms.ImageList
    Private WithEvents _ilstSesPassiveTabs As System.Windows.Forms.ImageList
    Private WithEvents _ilstSesActiveTabs As System.Windows.Forms.ImageList
    Private WithEvents _ilstTabStuds As System.Windows.Forms.ImageList
    Private WithEvents _picSpeaker As System.Windows.Forms.PictureBox
    Private WithEvents _ilstMute As System.Windows.Forms.ImageList
    Private WithEvents _ilstButton30_20 As System.Windows.Forms.ImageList
    Private WithEvents _ilstStudSessionIcons As System.Windows.Forms.ImageList 'add stereo spk mode button
    Private WithEvents _ilstTwinBtnRight As System.Windows.Forms.ImageList
    Private WithEvents _ilstTwinBtnLeft_F As System.Windows.Forms.ImageList
    Private WithEvents _ilstTwinBtnLeft_D As System.Windows.Forms.ImageList
    Private WithEvents _ilstTwinBtnLeft_A As System.Windows.Forms.ImageList
    Private WithEvents _ilstTwinBtnLeft_C As System.Windows.Forms.ImageList
    Private WithEvents _ilstTwinBtnLeft_E As System.Windows.Forms.ImageList
    Private WithEvents _ilstTwinBtnLeft_B As System.Windows.Forms.ImageList
    Private WithEvents _ilstButton150_20 As System.Windows.Forms.ImageList
    Private WithEvents _ilstFollowStatus As System.Windows.Forms.ImageList
    Private WithEvents _picFollowStatusBG As System.Windows.Forms.PictureBox
    Private WithEvents _ilstTabButton As System.Windows.Forms.ImageList
    Private WithEvents _ilstStudSessionIconsN810 As System.Windows.Forms.ImageList
    Private WithEvents _ilstButton30_20_new As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrand))
        Me._ilstSesPassiveTabs = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstStudFailure = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstStudSessionIcons = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstStudRecIcons = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstStudPC = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstStudHelp = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTabButton = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstSelectionIcons = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstButtonIcons = New System.Windows.Forms.ImageList(Me.components)
        Me._picThumbNail = New System.Windows.Forms.PictureBox()
        Me._ilstStudSource = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstButton50_20 = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstSesActiveTabs = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTabStuds = New System.Windows.Forms.ImageList(Me.components)
        Me._picSpeaker = New System.Windows.Forms.PictureBox()
        Me._ilstMute = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstButton30_20 = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnRight = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnLeft_A = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnLeft_F = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnLeft_C = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnLeft_E = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnLeft_B = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTwinBtnLeft_D = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstButton150_20 = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstFollowStatus = New System.Windows.Forms.ImageList(Me.components)
        Me._picFollowStatusBG = New System.Windows.Forms.PictureBox()
        Me._ilstStudSessionIconsN810 = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstButton30_20_new = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstTabButtonGray = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstListViewIcons = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstExpandCollapse = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstSesFiles = New System.Windows.Forms.ImageList(Me.components)
        Me._picStudVolumeBG = New System.Windows.Forms.PictureBox()
        Me._ilistButton_STS_150_20 = New System.Windows.Forms.ImageList(Me.components)
        Me._ilstButton75_20 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me._picThumbNail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picSpeaker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picFollowStatusBG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picStudVolumeBG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_ilstSesPassiveTabs
        '
        Me._ilstSesPassiveTabs.ImageStream = CType(resources.GetObject("_ilstSesPassiveTabs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstSesPassiveTabs.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstSesPassiveTabs.Images.SetKeyName(0, "SessionA_passive_green.png")
        Me._ilstSesPassiveTabs.Images.SetKeyName(1, "")
        Me._ilstSesPassiveTabs.Images.SetKeyName(2, "SessionC_passive.png")
        Me._ilstSesPassiveTabs.Images.SetKeyName(3, "")
        Me._ilstSesPassiveTabs.Images.SetKeyName(4, "")
        Me._ilstSesPassiveTabs.Images.SetKeyName(5, "")
        Me._ilstSesPassiveTabs.Images.SetKeyName(6, "")
        Me._ilstSesPassiveTabs.Images.SetKeyName(7, "")
        Me._ilstSesPassiveTabs.Images.SetKeyName(8, "SessionA_passive.png")
        Me._ilstSesPassiveTabs.Images.SetKeyName(9, "")
        '
        '_ilstStudFailure
        '
        Me._ilstStudFailure.ImageStream = CType(resources.GetObject("_ilstStudFailure.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudFailure.TransparentColor = System.Drawing.Color.White
        Me._ilstStudFailure.Images.SetKeyName(0, "")
        '
        '_ilstStudSessionIcons
        '
        Me._ilstStudSessionIcons.ImageStream = CType(resources.GetObject("_ilstStudSessionIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudSessionIcons.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstStudSessionIcons.Images.SetKeyName(0, "picStud_A_monitor.png")
        Me._ilstStudSessionIcons.Images.SetKeyName(1, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(2, "picStud_C_monitor.png")
        Me._ilstStudSessionIcons.Images.SetKeyName(3, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(4, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(5, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(6, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(7, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(8, "")
        Me._ilstStudSessionIcons.Images.SetKeyName(9, "")
        '
        '_ilstStudRecIcons
        '
        Me._ilstStudRecIcons.ImageStream = CType(resources.GetObject("_ilstStudRecIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudRecIcons.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstStudRecIcons.Images.SetKeyName(0, "")
        Me._ilstStudRecIcons.Images.SetKeyName(1, "")
        Me._ilstStudRecIcons.Images.SetKeyName(2, "")
        Me._ilstStudRecIcons.Images.SetKeyName(3, "")
        Me._ilstStudRecIcons.Images.SetKeyName(4, "")
        Me._ilstStudRecIcons.Images.SetKeyName(5, "")
        Me._ilstStudRecIcons.Images.SetKeyName(6, "")
        '
        '_ilstStudPC
        '
        Me._ilstStudPC.ImageStream = CType(resources.GetObject("_ilstStudPC.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudPC.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstStudPC.Images.SetKeyName(0, "")
        Me._ilstStudPC.Images.SetKeyName(1, "")
        Me._ilstStudPC.Images.SetKeyName(2, "")
        Me._ilstStudPC.Images.SetKeyName(3, "")
        '
        '_ilstStudHelp
        '
        Me._ilstStudHelp.ImageStream = CType(resources.GetObject("_ilstStudHelp.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudHelp.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstStudHelp.Images.SetKeyName(0, "")
        '
        '_ilstTabButton
        '
        Me._ilstTabButton.ImageStream = CType(resources.GetObject("_ilstTabButton.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTabButton.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTabButton.Images.SetKeyName(0, "")
        Me._ilstTabButton.Images.SetKeyName(1, "")
        Me._ilstTabButton.Images.SetKeyName(2, "")
        Me._ilstTabButton.Images.SetKeyName(3, "")
        Me._ilstTabButton.Images.SetKeyName(4, "")
        Me._ilstTabButton.Images.SetKeyName(5, "")
        '
        '_ilstSelectionIcons
        '
        Me._ilstSelectionIcons.ImageStream = CType(resources.GetObject("_ilstSelectionIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstSelectionIcons.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstSelectionIcons.Images.SetKeyName(0, "")
        Me._ilstSelectionIcons.Images.SetKeyName(1, "")
        Me._ilstSelectionIcons.Images.SetKeyName(2, "")
        '
        '_ilstButtonIcons
        '
        Me._ilstButtonIcons.ImageStream = CType(resources.GetObject("_ilstButtonIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstButtonIcons.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstButtonIcons.Images.SetKeyName(0, "")
        Me._ilstButtonIcons.Images.SetKeyName(1, "")
        Me._ilstButtonIcons.Images.SetKeyName(2, "")
        Me._ilstButtonIcons.Images.SetKeyName(3, "")
        Me._ilstButtonIcons.Images.SetKeyName(4, "")
        Me._ilstButtonIcons.Images.SetKeyName(5, "")
        Me._ilstButtonIcons.Images.SetKeyName(6, "")
        Me._ilstButtonIcons.Images.SetKeyName(7, "Arrow_Left_E.ICO")
        Me._ilstButtonIcons.Images.SetKeyName(8, "Arrow_Left_D.ICO")
        Me._ilstButtonIcons.Images.SetKeyName(9, "")
        Me._ilstButtonIcons.Images.SetKeyName(10, "")
        Me._ilstButtonIcons.Images.SetKeyName(11, "")
        Me._ilstButtonIcons.Images.SetKeyName(12, "")
        Me._ilstButtonIcons.Images.SetKeyName(13, "")
        Me._ilstButtonIcons.Images.SetKeyName(14, "")
        Me._ilstButtonIcons.Images.SetKeyName(15, "")
        Me._ilstButtonIcons.Images.SetKeyName(16, "")
        Me._ilstButtonIcons.Images.SetKeyName(17, "")
        Me._ilstButtonIcons.Images.SetKeyName(18, "")
        Me._ilstButtonIcons.Images.SetKeyName(19, "")
        Me._ilstButtonIcons.Images.SetKeyName(20, "")
        Me._ilstButtonIcons.Images.SetKeyName(21, "")
        Me._ilstButtonIcons.Images.SetKeyName(22, "")
        Me._ilstButtonIcons.Images.SetKeyName(23, "")
        Me._ilstButtonIcons.Images.SetKeyName(24, "")
        Me._ilstButtonIcons.Images.SetKeyName(25, "")
        Me._ilstButtonIcons.Images.SetKeyName(26, "")
        Me._ilstButtonIcons.Images.SetKeyName(27, "")
        Me._ilstButtonIcons.Images.SetKeyName(28, "")
        Me._ilstButtonIcons.Images.SetKeyName(29, "")
        Me._ilstButtonIcons.Images.SetKeyName(30, "")
        Me._ilstButtonIcons.Images.SetKeyName(31, "")
        Me._ilstButtonIcons.Images.SetKeyName(32, "FitToWin2.ico")
        Me._ilstButtonIcons.Images.SetKeyName(33, "")
        Me._ilstButtonIcons.Images.SetKeyName(34, "")
        Me._ilstButtonIcons.Images.SetKeyName(35, "")
        Me._ilstButtonIcons.Images.SetKeyName(36, "")
        Me._ilstButtonIcons.Images.SetKeyName(37, "")
        Me._ilstButtonIcons.Images.SetKeyName(38, "")
        Me._ilstButtonIcons.Images.SetKeyName(39, "")
        Me._ilstButtonIcons.Images.SetKeyName(40, "")
        Me._ilstButtonIcons.Images.SetKeyName(41, "")
        Me._ilstButtonIcons.Images.SetKeyName(42, "")
        Me._ilstButtonIcons.Images.SetKeyName(43, "")
        Me._ilstButtonIcons.Images.SetKeyName(44, "")
        Me._ilstButtonIcons.Images.SetKeyName(45, "")
        Me._ilstButtonIcons.Images.SetKeyName(46, "")
        Me._ilstButtonIcons.Images.SetKeyName(47, "")
        Me._ilstButtonIcons.Images.SetKeyName(48, "")
        Me._ilstButtonIcons.Images.SetKeyName(49, "")
        Me._ilstButtonIcons.Images.SetKeyName(50, "")
        Me._ilstButtonIcons.Images.SetKeyName(51, "")
        Me._ilstButtonIcons.Images.SetKeyName(52, "")
        Me._ilstButtonIcons.Images.SetKeyName(53, "")
        Me._ilstButtonIcons.Images.SetKeyName(54, "")
        Me._ilstButtonIcons.Images.SetKeyName(55, "")
        Me._ilstButtonIcons.Images.SetKeyName(56, "")
        Me._ilstButtonIcons.Images.SetKeyName(57, "")
        Me._ilstButtonIcons.Images.SetKeyName(58, "")
        Me._ilstButtonIcons.Images.SetKeyName(59, "")
        Me._ilstButtonIcons.Images.SetKeyName(60, "")
        Me._ilstButtonIcons.Images.SetKeyName(61, "")
        Me._ilstButtonIcons.Images.SetKeyName(62, "")
        Me._ilstButtonIcons.Images.SetKeyName(63, "")
        Me._ilstButtonIcons.Images.SetKeyName(64, "")
        Me._ilstButtonIcons.Images.SetKeyName(65, "")
        Me._ilstButtonIcons.Images.SetKeyName(66, "")
        Me._ilstButtonIcons.Images.SetKeyName(67, "")
        Me._ilstButtonIcons.Images.SetKeyName(68, "")
        Me._ilstButtonIcons.Images.SetKeyName(69, "")
        Me._ilstButtonIcons.Images.SetKeyName(70, "")
        Me._ilstButtonIcons.Images.SetKeyName(71, "")
        Me._ilstButtonIcons.Images.SetKeyName(72, "")
        Me._ilstButtonIcons.Images.SetKeyName(73, "")
        Me._ilstButtonIcons.Images.SetKeyName(74, "Input.GIF")
        Me._ilstButtonIcons.Images.SetKeyName(75, "Refresh.ico")
        Me._ilstButtonIcons.Images.SetKeyName(76, "windowsliveflag.png")
        Me._ilstButtonIcons.Images.SetKeyName(77, "ACCEPT_D.ico")
        Me._ilstButtonIcons.Images.SetKeyName(78, "Arrow_right_E.ICO")
        Me._ilstButtonIcons.Images.SetKeyName(79, "Arrow_right_D.ICO")
        Me._ilstButtonIcons.Images.SetKeyName(80, "Maximize.ico")
        Me._ilstButtonIcons.Images.SetKeyName(81, "ChangeAspectRatio.ico")
        Me._ilstButtonIcons.Images.SetKeyName(82, "AutoScan2.ico")
        Me._ilstButtonIcons.Images.SetKeyName(83, "Collaborate.ico")
        Me._ilstButtonIcons.Images.SetKeyName(84, "Mic3.ico")
        Me._ilstButtonIcons.Images.SetKeyName(85, "FixedPair.ico")
        Me._ilstButtonIcons.Images.SetKeyName(86, "RandomPair.ico")
        Me._ilstButtonIcons.Images.SetKeyName(87, "ArrowUp2.ico")
        Me._ilstButtonIcons.Images.SetKeyName(88, "ArrowDown2.ico")
        Me._ilstButtonIcons.Images.SetKeyName(89, "Chat_Disabled.ico")
        Me._ilstButtonIcons.Images.SetKeyName(90, "ScreenStop.ico")
        Me._ilstButtonIcons.Images.SetKeyName(91, "ScreenVideo.ico")
        Me._ilstButtonIcons.Images.SetKeyName(92, "autoList2.ico")
        Me._ilstButtonIcons.Images.SetKeyName(93, "FixedPairDisabled.ico")
        Me._ilstButtonIcons.Images.SetKeyName(94, "RandomPairDisabled.ico")
        Me._ilstButtonIcons.Images.SetKeyName(95, "Mic3disabled.ico")
        Me._ilstButtonIcons.Images.SetKeyName(96, "Timer16bw.png")
        '
        '_picThumbNail
        '
        Me._picThumbNail.Image = CType(resources.GetObject("_picThumbNail.Image"), System.Drawing.Image)
        Me._picThumbNail.Location = New System.Drawing.Point(56, 136)
        Me._picThumbNail.Name = "_picThumbNail"
        Me._picThumbNail.Size = New System.Drawing.Size(45, 34)
        Me._picThumbNail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picThumbNail.TabIndex = 39
        Me._picThumbNail.TabStop = False
        '
        '_ilstStudSource
        '
        Me._ilstStudSource.ImageStream = CType(resources.GetObject("_ilstStudSource.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudSource.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstStudSource.Images.SetKeyName(0, "picStud_A_source.png")
        Me._ilstStudSource.Images.SetKeyName(1, "")
        Me._ilstStudSource.Images.SetKeyName(2, "picStud_C_source.png")
        Me._ilstStudSource.Images.SetKeyName(3, "")
        Me._ilstStudSource.Images.SetKeyName(4, "")
        Me._ilstStudSource.Images.SetKeyName(5, "")
        Me._ilstStudSource.Images.SetKeyName(6, "")
        Me._ilstStudSource.Images.SetKeyName(7, "")
        '
        '_ilstButton50_20
        '
        Me._ilstButton50_20.ImageStream = CType(resources.GetObject("_ilstButton50_20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstButton50_20.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstButton50_20.Images.SetKeyName(0, "")
        Me._ilstButton50_20.Images.SetKeyName(1, "")
        Me._ilstButton50_20.Images.SetKeyName(2, "")
        Me._ilstButton50_20.Images.SetKeyName(3, "")
        Me._ilstButton50_20.Images.SetKeyName(4, "")
        Me._ilstButton50_20.Images.SetKeyName(5, "")
        '
        '_ilstSesActiveTabs
        '
        Me._ilstSesActiveTabs.ImageStream = CType(resources.GetObject("_ilstSesActiveTabs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstSesActiveTabs.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstSesActiveTabs.Images.SetKeyName(0, "SessionA_active_green.png")
        Me._ilstSesActiveTabs.Images.SetKeyName(1, "")
        Me._ilstSesActiveTabs.Images.SetKeyName(2, "SessionC_active.png")
        Me._ilstSesActiveTabs.Images.SetKeyName(3, "")
        Me._ilstSesActiveTabs.Images.SetKeyName(4, "")
        Me._ilstSesActiveTabs.Images.SetKeyName(5, "")
        Me._ilstSesActiveTabs.Images.SetKeyName(6, "")
        Me._ilstSesActiveTabs.Images.SetKeyName(7, "SessionA_active.png")
        Me._ilstSesActiveTabs.Images.SetKeyName(8, "")
        '
        '_ilstTabStuds
        '
        Me._ilstTabStuds.ImageStream = CType(resources.GetObject("_ilstTabStuds.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTabStuds.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTabStuds.Images.SetKeyName(0, "picStud_A.png")
        Me._ilstTabStuds.Images.SetKeyName(1, "")
        Me._ilstTabStuds.Images.SetKeyName(2, "picStud_C.png")
        Me._ilstTabStuds.Images.SetKeyName(3, "")
        Me._ilstTabStuds.Images.SetKeyName(4, "")
        Me._ilstTabStuds.Images.SetKeyName(5, "")
        Me._ilstTabStuds.Images.SetKeyName(6, "")
        Me._ilstTabStuds.Images.SetKeyName(7, "")
        Me._ilstTabStuds.Images.SetKeyName(8, "")
        '
        '_picSpeaker
        '
        Me._picSpeaker.BackColor = System.Drawing.Color.Transparent
        Me._picSpeaker.Image = CType(resources.GetObject("_picSpeaker.Image"), System.Drawing.Image)
        Me._picSpeaker.Location = New System.Drawing.Point(14, 134)
        Me._picSpeaker.Name = "_picSpeaker"
        Me._picSpeaker.Size = New System.Drawing.Size(24, 23)
        Me._picSpeaker.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picSpeaker.TabIndex = 41
        Me._picSpeaker.TabStop = False
        '
        '_ilstMute
        '
        Me._ilstMute.ImageStream = CType(resources.GetObject("_ilstMute.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstMute.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstMute.Images.SetKeyName(0, "")
        Me._ilstMute.Images.SetKeyName(1, "")
        Me._ilstMute.Images.SetKeyName(2, "")
        Me._ilstMute.Images.SetKeyName(3, "")
        '
        '_ilstButton30_20
        '
        Me._ilstButton30_20.ImageStream = CType(resources.GetObject("_ilstButton30_20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstButton30_20.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstButton30_20.Images.SetKeyName(0, "")
        Me._ilstButton30_20.Images.SetKeyName(1, "")
        Me._ilstButton30_20.Images.SetKeyName(2, "")
        Me._ilstButton30_20.Images.SetKeyName(3, "")
        Me._ilstButton30_20.Images.SetKeyName(4, "")
        Me._ilstButton30_20.Images.SetKeyName(5, "")
        '
        '_ilstTwinBtnRight
        '
        Me._ilstTwinBtnRight.ImageStream = CType(resources.GetObject("_ilstTwinBtnRight.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnRight.TransparentColor = System.Drawing.Color.White
        Me._ilstTwinBtnRight.Images.SetKeyName(0, "")
        Me._ilstTwinBtnRight.Images.SetKeyName(1, "")
        Me._ilstTwinBtnRight.Images.SetKeyName(2, "")
        Me._ilstTwinBtnRight.Images.SetKeyName(3, "")
        Me._ilstTwinBtnRight.Images.SetKeyName(4, "")
        Me._ilstTwinBtnRight.Images.SetKeyName(5, "")
        '
        '_ilstTwinBtnLeft_A
        '
        Me._ilstTwinBtnLeft_A.ImageStream = CType(resources.GetObject("_ilstTwinBtnLeft_A.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnLeft_A.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(0, "30_20_3_0.png")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(1, "30_20_3_1.png")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(2, "")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(3, "30_20_3_3.png")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(4, "30_20_3_4.png")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(5, "")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(6, "")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(7, "")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(8, "")
        Me._ilstTwinBtnLeft_A.Images.SetKeyName(9, "")
        '
        '_ilstTwinBtnLeft_F
        '
        Me._ilstTwinBtnLeft_F.ImageStream = CType(resources.GetObject("_ilstTwinBtnLeft_F.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnLeft_F.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTwinBtnLeft_F.Images.SetKeyName(0, "")
        Me._ilstTwinBtnLeft_F.Images.SetKeyName(1, "")
        Me._ilstTwinBtnLeft_F.Images.SetKeyName(2, "")
        Me._ilstTwinBtnLeft_F.Images.SetKeyName(3, "")
        Me._ilstTwinBtnLeft_F.Images.SetKeyName(4, "")
        Me._ilstTwinBtnLeft_F.Images.SetKeyName(5, "")
        '
        '_ilstTwinBtnLeft_C
        '
        Me._ilstTwinBtnLeft_C.ImageStream = CType(resources.GetObject("_ilstTwinBtnLeft_C.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnLeft_C.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(0, "C_ilst_0.png")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(1, "C_ilst_1.png")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(2, "")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(3, "C_ilst_3.png")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(4, "C_ilst_4.png")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(5, "")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(6, "")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(7, "")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(8, "")
        Me._ilstTwinBtnLeft_C.Images.SetKeyName(9, "")
        '
        '_ilstTwinBtnLeft_E
        '
        Me._ilstTwinBtnLeft_E.ImageStream = CType(resources.GetObject("_ilstTwinBtnLeft_E.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnLeft_E.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTwinBtnLeft_E.Images.SetKeyName(0, "")
        Me._ilstTwinBtnLeft_E.Images.SetKeyName(1, "")
        Me._ilstTwinBtnLeft_E.Images.SetKeyName(2, "")
        Me._ilstTwinBtnLeft_E.Images.SetKeyName(3, "")
        Me._ilstTwinBtnLeft_E.Images.SetKeyName(4, "")
        Me._ilstTwinBtnLeft_E.Images.SetKeyName(5, "")
        '
        '_ilstTwinBtnLeft_B
        '
        Me._ilstTwinBtnLeft_B.ImageStream = CType(resources.GetObject("_ilstTwinBtnLeft_B.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnLeft_B.TransparentColor = System.Drawing.Color.White
        Me._ilstTwinBtnLeft_B.Images.SetKeyName(0, "")
        Me._ilstTwinBtnLeft_B.Images.SetKeyName(1, "")
        Me._ilstTwinBtnLeft_B.Images.SetKeyName(2, "")
        Me._ilstTwinBtnLeft_B.Images.SetKeyName(3, "")
        Me._ilstTwinBtnLeft_B.Images.SetKeyName(4, "")
        Me._ilstTwinBtnLeft_B.Images.SetKeyName(5, "")
        '
        '_ilstTwinBtnLeft_D
        '
        Me._ilstTwinBtnLeft_D.ImageStream = CType(resources.GetObject("_ilstTwinBtnLeft_D.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTwinBtnLeft_D.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTwinBtnLeft_D.Images.SetKeyName(0, "")
        Me._ilstTwinBtnLeft_D.Images.SetKeyName(1, "")
        Me._ilstTwinBtnLeft_D.Images.SetKeyName(2, "")
        Me._ilstTwinBtnLeft_D.Images.SetKeyName(3, "")
        Me._ilstTwinBtnLeft_D.Images.SetKeyName(4, "")
        Me._ilstTwinBtnLeft_D.Images.SetKeyName(5, "")
        '
        '_ilstButton150_20
        '
        Me._ilstButton150_20.ImageStream = CType(resources.GetObject("_ilstButton150_20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstButton150_20.TransparentColor = System.Drawing.Color.White
        Me._ilstButton150_20.Images.SetKeyName(0, "")
        Me._ilstButton150_20.Images.SetKeyName(1, "")
        Me._ilstButton150_20.Images.SetKeyName(2, "")
        Me._ilstButton150_20.Images.SetKeyName(3, "")
        Me._ilstButton150_20.Images.SetKeyName(4, "")
        Me._ilstButton150_20.Images.SetKeyName(5, "")
        '
        '_ilstFollowStatus
        '
        Me._ilstFollowStatus.ImageStream = CType(resources.GetObject("_ilstFollowStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstFollowStatus.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstFollowStatus.Images.SetKeyName(0, "")
        Me._ilstFollowStatus.Images.SetKeyName(1, "")
        Me._ilstFollowStatus.Images.SetKeyName(2, "")
        '
        '_picFollowStatusBG
        '
        Me._picFollowStatusBG.BackColor = System.Drawing.Color.Transparent
        Me._picFollowStatusBG.Image = CType(resources.GetObject("_picFollowStatusBG.Image"), System.Drawing.Image)
        Me._picFollowStatusBG.Location = New System.Drawing.Point(148, 134)
        Me._picFollowStatusBG.Name = "_picFollowStatusBG"
        Me._picFollowStatusBG.Size = New System.Drawing.Size(160, 66)
        Me._picFollowStatusBG.TabIndex = 48
        Me._picFollowStatusBG.TabStop = False
        '
        '_ilstStudSessionIconsN810
        '
        Me._ilstStudSessionIconsN810.ImageStream = CType(resources.GetObject("_ilstStudSessionIconsN810.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstStudSessionIconsN810.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstStudSessionIconsN810.Images.SetKeyName(0, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(1, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(2, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(3, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(4, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(5, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(6, "")
        Me._ilstStudSessionIconsN810.Images.SetKeyName(7, "")
        '
        '_ilstButton30_20_new
        '
        Me._ilstButton30_20_new.ImageStream = CType(resources.GetObject("_ilstButton30_20_new.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstButton30_20_new.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstButton30_20_new.Images.SetKeyName(0, "")
        Me._ilstButton30_20_new.Images.SetKeyName(1, "")
        Me._ilstButton30_20_new.Images.SetKeyName(2, "")
        Me._ilstButton30_20_new.Images.SetKeyName(3, "")
        Me._ilstButton30_20_new.Images.SetKeyName(4, "")
        Me._ilstButton30_20_new.Images.SetKeyName(5, "")
        '
        '_ilstTabButtonGray
        '
        Me._ilstTabButtonGray.ImageStream = CType(resources.GetObject("_ilstTabButtonGray.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstTabButtonGray.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstTabButtonGray.Images.SetKeyName(0, "button225_25UE.GIF")
        Me._ilstTabButtonGray.Images.SetKeyName(1, "")
        Me._ilstTabButtonGray.Images.SetKeyName(2, "")
        Me._ilstTabButtonGray.Images.SetKeyName(3, "")
        Me._ilstTabButtonGray.Images.SetKeyName(4, "")
        Me._ilstTabButtonGray.Images.SetKeyName(5, "")
        '
        '_ilstListViewIcons
        '
        Me._ilstListViewIcons.ImageStream = CType(resources.GetObject("_ilstListViewIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstListViewIcons.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstListViewIcons.Images.SetKeyName(0, "ArrowDown.ico")
        Me._ilstListViewIcons.Images.SetKeyName(1, "ArrowUp.ico")
        '
        '_ilstExpandCollapse
        '
        Me._ilstExpandCollapse.ImageStream = CType(resources.GetObject("_ilstExpandCollapse.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstExpandCollapse.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstExpandCollapse.Images.SetKeyName(0, "ExpandAllSE.ico")
        Me._ilstExpandCollapse.Images.SetKeyName(1, "ExpandHilight (3).ico")
        Me._ilstExpandCollapse.Images.SetKeyName(2, "CollapseAllSE.ico")
        Me._ilstExpandCollapse.Images.SetKeyName(3, "CollapseHilight (3).ico")
        '
        '_ilstSesFiles
        '
        Me._ilstSesFiles.ImageStream = CType(resources.GetObject("_ilstSesFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstSesFiles.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstSesFiles.Images.SetKeyName(0, "Playlist_picCanvas_Pridelio_Green.png")
        Me._ilstSesFiles.Images.SetKeyName(1, "SesFilesUE_B.gif")
        Me._ilstSesFiles.Images.SetKeyName(2, "Playlist_picCanvas_C.png")
        Me._ilstSesFiles.Images.SetKeyName(3, "SesFilesUE_D.gif")
        Me._ilstSesFiles.Images.SetKeyName(4, "SesFilesUE_E.gif")
        Me._ilstSesFiles.Images.SetKeyName(5, "SesFilesUE_F.gif")
        Me._ilstSesFiles.Images.SetKeyName(6, "SesFilesUH.gif")
        Me._ilstSesFiles.Images.SetKeyName(7, "SesFilesUE_A.gif")
        Me._ilstSesFiles.Images.SetKeyName(8, "Playlist_picCanvas_.png")
        Me._ilstSesFiles.Images.SetKeyName(9, "Playlist_picCanvas_.png")
        Me._ilstSesFiles.Images.SetKeyName(10, "SesFilesUE_C.gif")
        '
        '_picStudVolumeBG
        '
        Me._picStudVolumeBG.BackColor = System.Drawing.Color.Transparent
        Me._picStudVolumeBG.Image = CType(resources.GetObject("_picStudVolumeBG.Image"), System.Drawing.Image)
        Me._picStudVolumeBG.InitialImage = Nothing
        Me._picStudVolumeBG.Location = New System.Drawing.Point(20, 22)
        Me._picStudVolumeBG.Name = "_picStudVolumeBG"
        Me._picStudVolumeBG.Size = New System.Drawing.Size(150, 40)
        Me._picStudVolumeBG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picStudVolumeBG.TabIndex = 49
        Me._picStudVolumeBG.TabStop = False
        '
        '_ilistButton_STS_150_20
        '
        Me._ilistButton_STS_150_20.ImageStream = CType(resources.GetObject("_ilistButton_STS_150_20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilistButton_STS_150_20.TransparentColor = System.Drawing.Color.White
        Me._ilistButton_STS_150_20.Images.SetKeyName(0, "")
        Me._ilistButton_STS_150_20.Images.SetKeyName(1, "")
        Me._ilistButton_STS_150_20.Images.SetKeyName(2, "")
        Me._ilistButton_STS_150_20.Images.SetKeyName(3, "btn_STS_150_20_.png")
        Me._ilistButton_STS_150_20.Images.SetKeyName(4, "btn_STS_150_20_2.png")
        Me._ilistButton_STS_150_20.Images.SetKeyName(5, "btn_STS_150_20_3.png")
        Me._ilistButton_STS_150_20.Images.SetKeyName(6, "")
        Me._ilistButton_STS_150_20.Images.SetKeyName(7, "")
        Me._ilistButton_STS_150_20.Images.SetKeyName(8, "")
        '
        '_ilstButton75_20
        '
        Me._ilstButton75_20.ImageStream = CType(resources.GetObject("_ilstButton75_20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me._ilstButton75_20.TransparentColor = System.Drawing.Color.Transparent
        Me._ilstButton75_20.Images.SetKeyName(0, "")
        Me._ilstButton75_20.Images.SetKeyName(1, "")
        Me._ilstButton75_20.Images.SetKeyName(2, "")
        Me._ilstButton75_20.Images.SetKeyName(3, "")
        Me._ilstButton75_20.Images.SetKeyName(4, "")
        Me._ilstButton75_20.Images.SetKeyName(5, "")
        '
        'frmBrand
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 246)
        Me.ControlBox = False
        Me.Controls.Add(Me._picStudVolumeBG)
        Me.Controls.Add(Me._picFollowStatusBG)
        Me.Controls.Add(Me._picSpeaker)
        Me.Controls.Add(Me._picThumbNail)
        Me.MaximizeBox = False
        Me.Name = "frmBrand"
        CType(Me._picThumbNail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picSpeaker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picFollowStatusBG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picStudVolumeBG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class

End Namespace
