Namespace Brand
Partial Public Class frmImages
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
    Friend WithEvents picCompanyLogo As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImages))
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.picTitleBG = New System.Windows.Forms.PictureBox
        Me.picCornerTopRight = New System.Windows.Forms.PictureBox
        Me.picTitleStretch = New System.Windows.Forms.PictureBox
        Me.picRightBorder = New System.Windows.Forms.PictureBox
        Me.picRightStretch = New System.Windows.Forms.PictureBox
        Me.picCornerBottomRight = New System.Windows.Forms.PictureBox
        Me.picBottomRight = New System.Windows.Forms.PictureBox
        Me.picBottomLeft = New System.Windows.Forms.PictureBox
        Me.picLeftStretch = New System.Windows.Forms.PictureBox
        Me.ilstAppButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.picVolumeBG = New System.Windows.Forms.PictureBox
        Me.ilstVolSlider = New System.Windows.Forms.ImageList(Me.components)
        Me.ilstMute = New System.Windows.Forms.ImageList(Me.components)
        Me.picBottomStretch = New System.Windows.Forms.PictureBox
        Me.picTalkingTo = New System.Windows.Forms.PictureBox
        Me.picCompanyLogo = New System.Windows.Forms.PictureBox
        Me.picIvonaLogo = New System.Windows.Forms.PictureBox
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
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(16, 8)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(188, 52)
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
        Me.ilstAppButtons.Images.SetKeyName(0, "")
        Me.ilstAppButtons.Images.SetKeyName(1, "")
        Me.ilstAppButtons.Images.SetKeyName(2, "")
        Me.ilstAppButtons.Images.SetKeyName(3, "")
        Me.ilstAppButtons.Images.SetKeyName(4, "")
        Me.ilstAppButtons.Images.SetKeyName(5, "")
        Me.ilstAppButtons.Images.SetKeyName(6, "")
        Me.ilstAppButtons.Images.SetKeyName(7, "")
        Me.ilstAppButtons.Images.SetKeyName(8, "")
        Me.ilstAppButtons.Images.SetKeyName(9, "")
        Me.ilstAppButtons.Images.SetKeyName(10, "")
        Me.ilstAppButtons.Images.SetKeyName(11, "")
        '
        'picVolumeBG
        '
        Me.picVolumeBG.Image = CType(resources.GetObject("picVolumeBG.Image"), System.Drawing.Image)
        Me.picVolumeBG.Location = New System.Drawing.Point(64, 352)
        Me.picVolumeBG.Name = "picVolumeBG"
        Me.picVolumeBG.Size = New System.Drawing.Size(176, 38)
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
        Me.picTalkingTo.Image = CType(resources.GetObject("picTalkingTo.Image"), System.Drawing.Image)
        Me.picTalkingTo.Location = New System.Drawing.Point(384, 330)
        Me.picTalkingTo.Name = "picTalkingTo"
        Me.picTalkingTo.Size = New System.Drawing.Size(160, 42)
        Me.picTalkingTo.TabIndex = 45
        Me.picTalkingTo.TabStop = False
        '
        'picCompanyLogo
        '
        Me.picCompanyLogo.BackColor = System.Drawing.Color.Transparent
        Me.picCompanyLogo.Image = CType(resources.GetObject("picCompanyLogo.Image"), System.Drawing.Image)
        Me.picCompanyLogo.Location = New System.Drawing.Point(64, 200)
        Me.picCompanyLogo.Name = "picCompanyLogo"
        Me.picCompanyLogo.Size = New System.Drawing.Size(318, 64)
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
        'frmImages
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(928, 702)
        Me.Controls.Add(Me.picIvonaLogo)
        Me.Controls.Add(Me.picCompanyLogo)
        Me.Controls.Add(Me.picTalkingTo) 'part of talk to chevrons
        Me.Controls.Add(Me.picBottomStretch) 'bottom stretch of the List pane
        Me.Controls.Add(Me.picVolumeBG) 'the bar material
        Me.Controls.Add(Me.picLeftStretch)
        Me.Controls.Add(Me.picBottomRight)
        Me.Controls.Add(Me.picCornerBottomRight)
        Me.Controls.Add(Me.picRightStretch)
        Me.Controls.Add(Me.picTitleStretch)
        Me.Controls.Add(Me.picCornerTopRight)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.picTitleBG)
        Me.Controls.Add(Me.picRightBorder) 'Right border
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
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
