Namespace BrandPridelio
Partial Public Class frmImages
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents picTitleBG As System.Windows.Forms.PictureBox
    Friend WithEvents picCornerTopRight As System.Windows.Forms.PictureBox
    Friend WithEvents picTitleStretch As System.Windows.Forms.PictureBox
    Friend WithEvents picRightBorder As System.Windows.Forms.PictureBox
    Friend WithEvents picRightStretch As System.Windows.Forms.PictureBox
    Friend WithEvents picCornerBottomRight As System.Windows.Forms.PictureBox
    Friend WithEvents picBottomRight As System.Windows.Forms.PictureBox
    Friend WithEvents picBottomLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picLeftStretch As System.Windows.Forms.PictureBox
    Friend WithEvents ilstAppButtons As System.Windows.Forms.ImageList
    Friend WithEvents picVolumeBG As System.Windows.Forms.PictureBox
    Friend WithEvents ilstVolSlider As System.Windows.Forms.ImageList
    Friend WithEvents ilstMute As System.Windows.Forms.ImageList
    Friend WithEvents picBottomStretch As System.Windows.Forms.PictureBox
    Friend WithEvents picTalkingTo As System.Windows.Forms.PictureBox
    Friend WithEvents picIvonaLogo As System.Windows.Forms.PictureBox
    Friend WithEvents picLogoSVA As System.Windows.Forms.PictureBox
    Friend WithEvents picCompanyLogoSVA As System.Windows.Forms.PictureBox
    Friend WithEvents picNuanceLogo As System.Windows.Forms.PictureBox
    Friend WithEvents picLogoFTE As System.Windows.Forms.PictureBox
    Friend WithEvents picCompanyLogoFTE As System.Windows.Forms.PictureBox
    Friend WithEvents picCompanyLogoCollins As System.Windows.Forms.PictureBox
    Friend WithEvents picLogoCollins As System.Windows.Forms.PictureBox
    Friend WithEvents picClose As System.Windows.Forms.PictureBox
    Friend WithEvents picMaximize As System.Windows.Forms.PictureBox
    Friend WithEvents picMinimize As System.Windows.Forms.PictureBox
    Friend WithEvents picRestore As System.Windows.Forms.PictureBox
    Friend WithEvents picRestore2 As System.Windows.Forms.PictureBox
    Friend WithEvents picRestore3 As System.Windows.Forms.PictureBox
    Friend WithEvents picMimimize2 As System.Windows.Forms.PictureBox
    Friend WithEvents picMimimize3 As System.Windows.Forms.PictureBox
    Friend WithEvents picClose2 As System.Windows.Forms.PictureBox
    Friend WithEvents picClose3 As System.Windows.Forms.PictureBox
    Friend WithEvents picMaximize2 As System.Windows.Forms.PictureBox
    Friend WithEvents picMaximize3 As System.Windows.Forms.PictureBox
    Friend WithEvents picCompanyLogo As System.Windows.Forms.PictureBox
#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Please do not change the following code. "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImages))
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.picTitleBG = New System.Windows.Forms.PictureBox()
        Me.picCornerTopRight = New System.Windows.Forms.PictureBox()
        Me.picTitleStretch = New System.Windows.Forms.PictureBox()
        Me.picRightBorder = New System.Windows.Forms.PictureBox()
        Me.picRightStretch = New System.Windows.Forms.PictureBox()
        Me.picCornerBottomRight = New System.Windows.Forms.PictureBox()
        Me.picBottomRight = New System.Windows.Forms.PictureBox()
        Me.picBottomLeft = New System.Windows.Forms.PictureBox()
        Me.picLeftStretch = New System.Windows.Forms.PictureBox()
        Me.ilstAppButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.picVolumeBG = New System.Windows.Forms.PictureBox()
        Me.ilstVolSlider = New System.Windows.Forms.ImageList(Me.components)
        Me.ilstMute = New System.Windows.Forms.ImageList(Me.components)
        Me.picBottomStretch = New System.Windows.Forms.PictureBox()
        Me.picTalkingTo = New System.Windows.Forms.PictureBox()
        Me.picCompanyLogo = New System.Windows.Forms.PictureBox()
        Me.picIvonaLogo = New System.Windows.Forms.PictureBox()
        Me.picLogoSVA = New System.Windows.Forms.PictureBox()
        Me.picCompanyLogoSVA = New System.Windows.Forms.PictureBox()
        Me.picNuanceLogo = New System.Windows.Forms.PictureBox()
        Me.picLogoFTE = New System.Windows.Forms.PictureBox()
        Me.picCompanyLogoFTE = New System.Windows.Forms.PictureBox()
        Me.picCompanyLogoCollins = New System.Windows.Forms.PictureBox()
        Me.picLogoCollins = New System.Windows.Forms.PictureBox()
        Me.picClose = New System.Windows.Forms.PictureBox()
        Me.picMaximize = New System.Windows.Forms.PictureBox()
        Me.picMinimize = New System.Windows.Forms.PictureBox()
        Me.picRestore = New System.Windows.Forms.PictureBox()
        Me.picRestore2 = New System.Windows.Forms.PictureBox()
        Me.picRestore3 = New System.Windows.Forms.PictureBox()
        Me.picMimimize2 = New System.Windows.Forms.PictureBox()
        Me.picMimimize3 = New System.Windows.Forms.PictureBox()
        Me.picClose2 = New System.Windows.Forms.PictureBox()
        Me.picClose3 = New System.Windows.Forms.PictureBox()
        Me.picMaximize2 = New System.Windows.Forms.PictureBox()
        Me.picMaximize3 = New System.Windows.Forms.PictureBox()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTitleBG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCornerTopRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTitleStretch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRightBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRightStretch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCornerBottomRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBottomRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBottomLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeftStretch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVolumeBG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBottomStretch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTalkingTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCompanyLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIvonaLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogoSVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCompanyLogoSVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNuanceLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogoFTE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCompanyLogoFTE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCompanyLogoCollins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogoCollins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMaximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRestore2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRestore3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMimimize2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMimimize3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMaximize2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMaximize3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(232, 106)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(71, 11)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 1
        Me.picLogo.TabStop = False
        '
        'picTitleBG
        '
        Me.picTitleBG.BackColor = System.Drawing.Color.Transparent
        Me.picTitleBG.Image = CType(resources.GetObject("picTitleBG.Image"), System.Drawing.Image)
        Me.picTitleBG.Location = New System.Drawing.Point(112, 16)
        Me.picTitleBG.Name = "picTitleBG"
        Me.picTitleBG.Size = New System.Drawing.Size(741, 52)
        Me.picTitleBG.TabIndex = 8
        Me.picTitleBG.TabStop = False
        '
        'picCornerTopRight
        '
        Me.picCornerTopRight.Image = CType(resources.GetObject("picCornerTopRight.Image"), System.Drawing.Image)
        Me.picCornerTopRight.Location = New System.Drawing.Point(832, 56)
        Me.picCornerTopRight.Name = "picCornerTopRight"
        Me.picCornerTopRight.Size = New System.Drawing.Size(90, 52)
        Me.picCornerTopRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCornerTopRight.TabIndex = 18
        Me.picCornerTopRight.TabStop = False
        '
        'picTitleStretch
        '
        Me.picTitleStretch.BackgroundImage = CType(resources.GetObject("picTitleStretch.BackgroundImage"), System.Drawing.Image)
        Me.picTitleStretch.Location = New System.Drawing.Point(784, 32)
        Me.picTitleStretch.Name = "picTitleStretch"
        Me.picTitleStretch.Size = New System.Drawing.Size(100, 50)
        Me.picTitleStretch.TabIndex = 19
        Me.picTitleStretch.TabStop = False
        '
        'picRightBorder
        '
        Me.picRightBorder.BackColor = System.Drawing.Color.Transparent
        Me.picRightBorder.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.picRightBorder.Image = CType(resources.GetObject("picRightBorder.Image"), System.Drawing.Image)
        Me.picRightBorder.Location = New System.Drawing.Point(904, 24)
        Me.picRightBorder.Name = "picRightBorder"
        Me.picRightBorder.Size = New System.Drawing.Size(16, 660)
        Me.picRightBorder.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRightBorder.TabIndex = 20
        Me.picRightBorder.TabStop = False
        '
        'picRightStretch
        '
        Me.picRightStretch.BackgroundImage = CType(resources.GetObject("picRightStretch.BackgroundImage"), System.Drawing.Image)
        Me.picRightStretch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picRightStretch.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.picRightStretch.Location = New System.Drawing.Point(880, 640)
        Me.picRightStretch.Name = "picRightStretch"
        Me.picRightStretch.Size = New System.Drawing.Size(16, 10)
        Me.picRightStretch.TabIndex = 21
        Me.picRightStretch.TabStop = False
        '
        'picCornerBottomRight
        '
        Me.picCornerBottomRight.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.picCornerBottomRight.Image = CType(resources.GetObject("picCornerBottomRight.Image"), System.Drawing.Image)
        Me.picCornerBottomRight.Location = New System.Drawing.Point(896, 664)
        Me.picCornerBottomRight.Name = "picCornerBottomRight"
        Me.picCornerBottomRight.Size = New System.Drawing.Size(22, 25)
        Me.picCornerBottomRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCornerBottomRight.TabIndex = 23
        Me.picCornerBottomRight.TabStop = False
        '
        'picBottomRight
        '
        Me.picBottomRight.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picBottomRight.Image = CType(resources.GetObject("picBottomRight.Image"), System.Drawing.Image)
        Me.picBottomRight.Location = New System.Drawing.Point(312, 664)
        Me.picBottomRight.Name = "picBottomRight"
        Me.picBottomRight.Size = New System.Drawing.Size(577, 25)
        Me.picBottomRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBottomRight.TabIndex = 24
        Me.picBottomRight.TabStop = False
        '
        'picBottomLeft
        '
        Me.picBottomLeft.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picBottomLeft.Image = CType(resources.GetObject("picBottomLeft.Image"), System.Drawing.Image)
        Me.picBottomLeft.Location = New System.Drawing.Point(8, 664)
        Me.picBottomLeft.Name = "picBottomLeft"
        Me.picBottomLeft.Size = New System.Drawing.Size(420, 20)
        Me.picBottomLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBottomLeft.TabIndex = 25
        Me.picBottomLeft.TabStop = False
        '
        'picLeftStretch
        '
        Me.picLeftStretch.BackgroundImage = CType(resources.GetObject("picLeftStretch.BackgroundImage"), System.Drawing.Image)
        Me.picLeftStretch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLeftStretch.Location = New System.Drawing.Point(8, 624)
        Me.picLeftStretch.Name = "picLeftStretch"
        Me.picLeftStretch.Size = New System.Drawing.Size(420, 1)
        Me.picLeftStretch.TabIndex = 26
        Me.picLeftStretch.TabStop = False
        '
        'ilstAppButtons
        '
        Me.ilstAppButtons.ImageStream = CType(resources.GetObject("ilstAppButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstAppButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilstAppButtons.Images.SetKeyName(0, "Minimize.png")
        Me.ilstAppButtons.Images.SetKeyName(1, "Minimize.png")
        Me.ilstAppButtons.Images.SetKeyName(2, "Minimize.png")
        Me.ilstAppButtons.Images.SetKeyName(3, "Maximize.png")
        Me.ilstAppButtons.Images.SetKeyName(4, "Maximize.png")
        Me.ilstAppButtons.Images.SetKeyName(5, "Maximize.png")
        Me.ilstAppButtons.Images.SetKeyName(6, "Restore.png")
        Me.ilstAppButtons.Images.SetKeyName(7, "Restore.png")
        Me.ilstAppButtons.Images.SetKeyName(8, "Restore.png")
        Me.ilstAppButtons.Images.SetKeyName(9, "Close.png")
        Me.ilstAppButtons.Images.SetKeyName(10, "Close.png")
        Me.ilstAppButtons.Images.SetKeyName(11, "Close.png")
        Me.ilstAppButtons.Images.SetKeyName(12, "")
        Me.ilstAppButtons.Images.SetKeyName(13, "")
        Me.ilstAppButtons.Images.SetKeyName(14, "")
        Me.ilstAppButtons.Images.SetKeyName(15, "")
        Me.ilstAppButtons.Images.SetKeyName(16, "")
        Me.ilstAppButtons.Images.SetKeyName(17, "")
        Me.ilstAppButtons.Images.SetKeyName(18, "")
        Me.ilstAppButtons.Images.SetKeyName(19, "")
        Me.ilstAppButtons.Images.SetKeyName(20, "")
        Me.ilstAppButtons.Images.SetKeyName(21, "")
        Me.ilstAppButtons.Images.SetKeyName(22, "")
        Me.ilstAppButtons.Images.SetKeyName(23, "")
        '
        'picVolumeBG
        '
        Me.picVolumeBG.Image = CType(resources.GetObject("picVolumeBG.Image"), System.Drawing.Image)
        Me.picVolumeBG.Location = New System.Drawing.Point(64, 352)
        Me.picVolumeBG.Name = "picVolumeBG"
        Me.picVolumeBG.Size = New System.Drawing.Size(153, 15)
        Me.picVolumeBG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picVolumeBG.TabIndex = 43
        Me.picVolumeBG.TabStop = False
        '
        'ilstVolSlider
        '
        Me.ilstVolSlider.ImageStream = CType(resources.GetObject("ilstVolSlider.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstVolSlider.TransparentColor = System.Drawing.Color.Transparent
        Me.ilstVolSlider.Images.SetKeyName(0, "")
        Me.ilstVolSlider.Images.SetKeyName(1, "")
        Me.ilstVolSlider.Images.SetKeyName(2, "")
        '
        'ilstMute
        '
        Me.ilstMute.ImageStream = CType(resources.GetObject("ilstMute.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstMute.TransparentColor = System.Drawing.Color.Transparent
        Me.ilstMute.Images.SetKeyName(0, "")
        Me.ilstMute.Images.SetKeyName(1, "")
        Me.ilstMute.Images.SetKeyName(2, "")
        Me.ilstMute.Images.SetKeyName(3, "")
        '
        'picBottomStretch
        '
        Me.picBottomStretch.BackgroundImage = CType(resources.GetObject("picBottomStretch.BackgroundImage"), System.Drawing.Image)
        Me.picBottomStretch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBottomStretch.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.picBottomStretch.Location = New System.Drawing.Point(832, 608)
        Me.picBottomStretch.Name = "picBottomStretch"
        Me.picBottomStretch.Size = New System.Drawing.Size(1, 39)
        Me.picBottomStretch.TabIndex = 44
        Me.picBottomStretch.TabStop = False
        '
        'picTalkingTo
        '
        Me.picTalkingTo.BackColor = System.Drawing.Color.Transparent
        Me.picTalkingTo.Image = CType(resources.GetObject("picTalkingTo.Image"), System.Drawing.Image)
        Me.picTalkingTo.Location = New System.Drawing.Point(384, 330)
        Me.picTalkingTo.Name = "picTalkingTo"
        Me.picTalkingTo.Size = New System.Drawing.Size(140, 30)
        Me.picTalkingTo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picTalkingTo.TabIndex = 45
        Me.picTalkingTo.TabStop = False
        '
        'picCompanyLogo
        '
        Me.picCompanyLogo.BackColor = System.Drawing.Color.Transparent
        Me.picCompanyLogo.Image = CType(resources.GetObject("picCompanyLogo.Image"), System.Drawing.Image)
        Me.picCompanyLogo.Location = New System.Drawing.Point(535, 200)
        Me.picCompanyLogo.Name = "picCompanyLogo"
        Me.picCompanyLogo.Size = New System.Drawing.Size(186, 28)
        Me.picCompanyLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCompanyLogo.TabIndex = 48
        Me.picCompanyLogo.TabStop = False
        '
        'picIvonaLogo
        '
        Me.picIvonaLogo.BackColor = System.Drawing.Color.Transparent
        Me.picIvonaLogo.Image = CType(resources.GetObject("picIvonaLogo.Image"), System.Drawing.Image)
        Me.picIvonaLogo.Location = New System.Drawing.Point(405, 200)
        Me.picIvonaLogo.Name = "picIvonaLogo"
        Me.picIvonaLogo.Size = New System.Drawing.Size(75, 21)
        Me.picIvonaLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIvonaLogo.TabIndex = 48
        Me.picIvonaLogo.TabStop = False
        '
        'picLogoSVA
        '
        Me.picLogoSVA.Image = CType(resources.GetObject("picLogoSVA.Image"), System.Drawing.Image)
        Me.picLogoSVA.Location = New System.Drawing.Point(38, 106)
        Me.picLogoSVA.Name = "picLogoSVA"
        Me.picLogoSVA.Size = New System.Drawing.Size(188, 41)
        Me.picLogoSVA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogoSVA.TabIndex = 49
        Me.picLogoSVA.TabStop = False
        '
        'picCompanyLogoSVA
        '
        Me.picCompanyLogoSVA.BackColor = System.Drawing.Color.Transparent
        Me.picCompanyLogoSVA.Image = CType(resources.GetObject("picCompanyLogoSVA.Image"), System.Drawing.Image)
        Me.picCompanyLogoSVA.Location = New System.Drawing.Point(64, 178)
        Me.picCompanyLogoSVA.Name = "picCompanyLogoSVA"
        Me.picCompanyLogoSVA.Size = New System.Drawing.Size(318, 64)
        Me.picCompanyLogoSVA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCompanyLogoSVA.TabIndex = 50
        Me.picCompanyLogoSVA.TabStop = False
        '
        'picNuanceLogo
        '
        Me.picNuanceLogo.BackColor = System.Drawing.Color.Transparent
        Me.picNuanceLogo.Image = CType(resources.GetObject("picNuanceLogo.Image"), System.Drawing.Image)
        Me.picNuanceLogo.Location = New System.Drawing.Point(405, 227)
        Me.picNuanceLogo.Name = "picNuanceLogo"
        Me.picNuanceLogo.Size = New System.Drawing.Size(75, 17)
        Me.picNuanceLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picNuanceLogo.TabIndex = 51
        Me.picNuanceLogo.TabStop = False
        '
        'picLogoFTE
        '
        Me.picLogoFTE.Image = CType(resources.GetObject("picLogoFTE.Image"), System.Drawing.Image)
        Me.picLogoFTE.Location = New System.Drawing.Point(463, 106)
        Me.picLogoFTE.Name = "picLogoFTE"
        Me.picLogoFTE.Size = New System.Drawing.Size(188, 41)
        Me.picLogoFTE.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogoFTE.TabIndex = 49
        Me.picLogoFTE.TabStop = False
        '
        'picCompanyLogoFTE
        '
        Me.picCompanyLogoFTE.BackColor = System.Drawing.Color.Transparent
        Me.picCompanyLogoFTE.Image = CType(resources.GetObject("picCompanyLogoFTE.Image"), System.Drawing.Image)
        Me.picCompanyLogoFTE.Location = New System.Drawing.Point(64, 263)
        Me.picCompanyLogoFTE.Name = "picCompanyLogoFTE"
        Me.picCompanyLogoFTE.Size = New System.Drawing.Size(316, 64)
        Me.picCompanyLogoFTE.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCompanyLogoFTE.TabIndex = 50
        Me.picCompanyLogoFTE.TabStop = False
        '
        'picCompanyLogoCollins
        '
        Me.picCompanyLogoCollins.BackColor = System.Drawing.Color.Transparent
        Me.picCompanyLogoCollins.Image = CType(resources.GetObject("picCompanyLogoCollins.Image"), System.Drawing.Image)
        Me.picCompanyLogoCollins.Location = New System.Drawing.Point(585, 263)
        Me.picCompanyLogoCollins.Name = "picCompanyLogoCollins"
        Me.picCompanyLogoCollins.Size = New System.Drawing.Size(207, 64)
        Me.picCompanyLogoCollins.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCompanyLogoCollins.TabIndex = 52
        Me.picCompanyLogoCollins.TabStop = False
        '
        'picLogoCollins
        '
        Me.picLogoCollins.ErrorImage = CType(resources.GetObject("picLogoCollins.ErrorImage"), System.Drawing.Image)
        Me.picLogoCollins.Image = CType(resources.GetObject("picLogoCollins.Image"), System.Drawing.Image)
        Me.picLogoCollins.Location = New System.Drawing.Point(680, 106)
        Me.picLogoCollins.Name = "picLogoCollins"
        Me.picLogoCollins.Size = New System.Drawing.Size(133, 41)
        Me.picLogoCollins.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogoCollins.TabIndex = 53
        Me.picLogoCollins.TabStop = False
        '
        'picClose
        '
        Me.picClose.BackColor = System.Drawing.Color.Transparent
        Me.picClose.Image = CType(resources.GetObject("picClose.Image"), System.Drawing.Image)
        Me.picClose.Location = New System.Drawing.Point(545, 519)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(96, 96)
        Me.picClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClose.TabIndex = 54
        Me.picClose.TabStop = False
        '
        'picMaximize
        '
        Me.picMaximize.BackColor = System.Drawing.Color.Transparent
        Me.picMaximize.Image = CType(resources.GetObject("picMaximize.Image"), System.Drawing.Image)
        Me.picMaximize.Location = New System.Drawing.Point(647, 519)
        Me.picMaximize.Name = "picMaximize"
        Me.picMaximize.Size = New System.Drawing.Size(96, 96)
        Me.picMaximize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMaximize.TabIndex = 54
        Me.picMaximize.TabStop = False
        '
        'picMinimize
        '
        Me.picMinimize.BackColor = System.Drawing.Color.Transparent
        Me.picMinimize.Image = CType(resources.GetObject("picMinimize.Image"), System.Drawing.Image)
        Me.picMinimize.Location = New System.Drawing.Point(442, 519)
        Me.picMinimize.Name = "picMinimize"
        Me.picMinimize.Size = New System.Drawing.Size(96, 96)
        Me.picMinimize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMinimize.TabIndex = 54
        Me.picMinimize.TabStop = False
        '
        'picRestore
        '
        Me.picRestore.BackColor = System.Drawing.Color.Transparent
        Me.picRestore.Image = CType(resources.GetObject("picRestore.Image"), System.Drawing.Image)
        Me.picRestore.Location = New System.Drawing.Point(340, 519)
        Me.picRestore.Name = "picRestore"
        Me.picRestore.Size = New System.Drawing.Size(96, 96)
        Me.picRestore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRestore.TabIndex = 54
        Me.picRestore.TabStop = False
        '
        'picRestore2
        '
        Me.picRestore2.BackColor = System.Drawing.Color.Transparent
        Me.picRestore2.Image = CType(resources.GetObject("picRestore2.Image"), System.Drawing.Image)
        Me.picRestore2.Location = New System.Drawing.Point(303, 491)
        Me.picRestore2.Name = "picRestore2"
        Me.picRestore2.Size = New System.Drawing.Size(96, 96)
        Me.picRestore2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRestore2.TabIndex = 54
        Me.picRestore2.TabStop = False
        '
        'picRestore3
        '
        Me.picRestore3.BackColor = System.Drawing.Color.Transparent
        Me.picRestore3.Image = CType(resources.GetObject("picRestore3.Image"), System.Drawing.Image)
        Me.picRestore3.Location = New System.Drawing.Point(257, 458)
        Me.picRestore3.Name = "picRestore3"
        Me.picRestore3.Size = New System.Drawing.Size(96, 96)
        Me.picRestore3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRestore3.TabIndex = 54
        Me.picRestore3.TabStop = False
        '
        'picMimimize2
        '
        Me.picMimimize2.BackColor = System.Drawing.Color.Transparent
        Me.picMimimize2.Image = CType(resources.GetObject("picMimimize2.Image"), System.Drawing.Image)
        Me.picMimimize2.Location = New System.Drawing.Point(428, 458)
        Me.picMimimize2.Name = "picMimimize2"
        Me.picMimimize2.Size = New System.Drawing.Size(96, 96)
        Me.picMimimize2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMimimize2.TabIndex = 54
        Me.picMimimize2.TabStop = False
        '
        'picMimimize3
        '
        Me.picMimimize3.BackColor = System.Drawing.Color.Transparent
        Me.picMimimize3.Image = CType(resources.GetObject("picMimimize3.Image"), System.Drawing.Image)
        Me.picMimimize3.Location = New System.Drawing.Point(384, 417)
        Me.picMimimize3.Name = "picMimimize3"
        Me.picMimimize3.Size = New System.Drawing.Size(96, 96)
        Me.picMimimize3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMimimize3.TabIndex = 54
        Me.picMimimize3.TabStop = False
        '
        'picClose2
        '
        Me.picClose2.BackColor = System.Drawing.Color.Transparent
        Me.picClose2.Image = CType(resources.GetObject("picClose2.Image"), System.Drawing.Image)
        Me.picClose2.Location = New System.Drawing.Point(535, 458)
        Me.picClose2.Name = "picClose2"
        Me.picClose2.Size = New System.Drawing.Size(96, 96)
        Me.picClose2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClose2.TabIndex = 54
        Me.picClose2.TabStop = False
        '
        'picClose3
        '
        Me.picClose3.BackColor = System.Drawing.Color.Transparent
        Me.picClose3.Image = CType(resources.GetObject("picClose3.Image"), System.Drawing.Image)
        Me.picClose3.Location = New System.Drawing.Point(535, 401)
        Me.picClose3.Name = "picClose3"
        Me.picClose3.Size = New System.Drawing.Size(96, 96)
        Me.picClose3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClose3.TabIndex = 54
        Me.picClose3.TabStop = False
        '
        'picMaximize2
        '
        Me.picMaximize2.BackColor = System.Drawing.Color.Transparent
        Me.picMaximize2.Image = CType(resources.GetObject("picMaximize2.Image"), System.Drawing.Image)
        Me.picMaximize2.Location = New System.Drawing.Point(660, 458)
        Me.picMaximize2.Name = "picMaximize2"
        Me.picMaximize2.Size = New System.Drawing.Size(96, 96)
        Me.picMaximize2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMaximize2.TabIndex = 54
        Me.picMaximize2.TabStop = False
        '
        'picMaximize3
        '
        Me.picMaximize3.BackColor = System.Drawing.Color.Transparent
        Me.picMaximize3.Image = CType(resources.GetObject("picMaximize3.Image"), System.Drawing.Image)
        Me.picMaximize3.Location = New System.Drawing.Point(696, 401)
        Me.picMaximize3.Name = "picMaximize3"
        Me.picMaximize3.Size = New System.Drawing.Size(96, 96)
        Me.picMaximize3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMaximize3.TabIndex = 54
        Me.picMaximize3.TabStop = False
        '
        'frmImages
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(2632, 1421)
        Me.Controls.Add(Me.picRestore3)
        Me.Controls.Add(Me.picRestore2)
        Me.Controls.Add(Me.picRestore)
        Me.Controls.Add(Me.picMimimize3)
        Me.Controls.Add(Me.picMimimize2)
        Me.Controls.Add(Me.picMinimize)
        Me.Controls.Add(Me.picMaximize3)
        Me.Controls.Add(Me.picMaximize2)
        Me.Controls.Add(Me.picMaximize)
        Me.Controls.Add(Me.picClose3)
        Me.Controls.Add(Me.picClose2)
        Me.Controls.Add(Me.picClose)
        Me.Controls.Add(Me.picLogoCollins)
        Me.Controls.Add(Me.picCompanyLogoCollins)
        Me.Controls.Add(Me.picNuanceLogo)
        Me.Controls.Add(Me.picCompanyLogoFTE)
        Me.Controls.Add(Me.picCompanyLogoSVA)
        Me.Controls.Add(Me.picLogoFTE)
        Me.Controls.Add(Me.picLogoSVA)
        Me.Controls.Add(Me.picIvonaLogo)
        Me.Controls.Add(Me.picCompanyLogo)
        Me.Controls.Add(Me.picTalkingTo)
        Me.Controls.Add(Me.picBottomStretch)
        Me.Controls.Add(Me.picVolumeBG)
        Me.Controls.Add(Me.picLeftStretch)
        Me.Controls.Add(Me.picBottomRight)
        Me.Controls.Add(Me.picCornerBottomRight)
        Me.Controls.Add(Me.picRightStretch)
        Me.Controls.Add(Me.picTitleStretch)
        Me.Controls.Add(Me.picCornerTopRight)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.picTitleBG)
        Me.Controls.Add(Me.picRightBorder)
        Me.Controls.Add(Me.picBottomLeft)
        Me.Name = "frmImages"
        Me.Text = "frmImages"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTitleBG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCornerTopRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTitleStretch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRightBorder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRightStretch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCornerBottomRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBottomRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBottomLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeftStretch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVolumeBG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBottomStretch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTalkingTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCompanyLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIvonaLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogoSVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCompanyLogoSVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNuanceLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogoFTE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCompanyLogoFTE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCompanyLogoCollins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogoCollins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMaximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRestore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRestore2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRestore3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMimimize2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMimimize3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMaximize2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMaximize3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
End Namespace
