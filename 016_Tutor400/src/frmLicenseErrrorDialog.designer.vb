Partial Class frmLicenseErrrorDialog
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents lblInfoText As System.Windows.Forms.Label

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Friend WithEvents lblLicText As System.Windows.Forms.Label
  Friend WithEvents lblLicIDText As System.Windows.Forms.Label
  Friend WithEvents lblLicID As System.Windows.Forms.Label
  Friend WithEvents pnlBottom As System.Windows.Forms.Panel
  Friend WithEvents btnExit As System.Windows.Forms.Button
  Friend WithEvents btnRequestLic As System.Windows.Forms.Button
  Friend WithEvents btnOpenLicMan As System.Windows.Forms.Button
  Friend WithEvents pnlTop As System.Windows.Forms.Panel
  Friend WithEvents lblTitle As System.Windows.Forms.Label
  Friend WithEvents picIcon As System.Windows.Forms.PictureBox
  Friend WithEvents lblLic As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Me.lblInfoText = New System.Windows.Forms.Label
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.lblLicText = New System.Windows.Forms.Label
    Me.lblLicIDText = New System.Windows.Forms.Label
    Me.lblLicID = New System.Windows.Forms.Label
    Me.lblLic = New System.Windows.Forms.Label
    Me.pnlBottom = New System.Windows.Forms.Panel
    Me.btnOpenLicMan = New System.Windows.Forms.Button
    Me.btnExit = New System.Windows.Forms.Button
    Me.btnRequestLic = New System.Windows.Forms.Button
    Me.pnlTop = New System.Windows.Forms.Panel
    Me.lblTitle = New System.Windows.Forms.Label
    Me.picIcon = New System.Windows.Forms.PictureBox
    Me.pnlBottom.SuspendLayout()
    Me.pnlTop.SuspendLayout()
    CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lblInfoText
    '
    Me.lblInfoText.Location = New System.Drawing.Point(66, 68)
    Me.lblInfoText.Name = "lblInfoText"
    Me.lblInfoText.Size = New System.Drawing.Size(341, 59)
    Me.lblInfoText.TabIndex = 0
    Me.lblInfoText.Text = "lblInfoText"
    '
    'lblLicText
    '
    Me.lblLicText.Location = New System.Drawing.Point(66, 136)
    Me.lblLicText.Name = "lblLicText"
    Me.lblLicText.Size = New System.Drawing.Size(160, 16)
    Me.lblLicText.TabIndex = 4
    Me.lblLicText.Text = "lblLicText"
    '
    'lblLicIDText
    '
    Me.lblLicIDText.Location = New System.Drawing.Point(66, 152)
    Me.lblLicIDText.Name = "lblLicIDText"
    Me.lblLicIDText.Size = New System.Drawing.Size(160, 16)
    Me.lblLicIDText.TabIndex = 5
    Me.lblLicIDText.Text = "lblLicIDText"
    '
    'lblLicID
    '
    Me.lblLicID.Location = New System.Drawing.Point(226, 152)
    Me.lblLicID.Name = "lblLicID"
    Me.lblLicID.Size = New System.Drawing.Size(160, 16)
    Me.lblLicID.TabIndex = 7
    Me.lblLicID.Text = "lblLicID"
    '
    'lblLic
    '
    Me.lblLic.Location = New System.Drawing.Point(226, 136)
    Me.lblLic.Name = "lblLic"
    Me.lblLic.Size = New System.Drawing.Size(160, 16)
    Me.lblLic.TabIndex = 6
    Me.lblLic.Text = "lblLic"
    '
    'pnlBottom
    '
    Me.pnlBottom.Controls.Add(Me.btnOpenLicMan)
    Me.pnlBottom.Controls.Add(Me.btnExit)
    Me.pnlBottom.Controls.Add(Me.btnRequestLic)
    Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlBottom.Location = New System.Drawing.Point(0, 183)
    Me.pnlBottom.Name = "pnlBottom"
    Me.pnlBottom.Size = New System.Drawing.Size(448, 40)
    Me.pnlBottom.TabIndex = 9
    '
    'btnOpenLicMan
    '
    Me.btnOpenLicMan.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.btnOpenLicMan.Location = New System.Drawing.Point(12, 11)
    Me.btnOpenLicMan.Name = "btnOpenLicMan"
    Me.btnOpenLicMan.Size = New System.Drawing.Size(152, 24)
    Me.btnOpenLicMan.TabIndex = 5
    Me.btnOpenLicMan.Text = "btnOpenLicMan"
    Me.btnOpenLicMan.UseVisualStyleBackColor = False
    '
    'btnExit
    '
    Me.btnExit.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.btnExit.Location = New System.Drawing.Point(346, 11)
    Me.btnExit.Name = "btnExit"
    Me.btnExit.Size = New System.Drawing.Size(90, 24)
    Me.btnExit.TabIndex = 4
    Me.btnExit.Text = "btnExit"
    Me.btnExit.UseVisualStyleBackColor = False
    '
    'btnRequestLic
    '
    Me.btnRequestLic.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.btnRequestLic.Location = New System.Drawing.Point(188, 11)
    Me.btnRequestLic.Name = "btnRequestLic"
    Me.btnRequestLic.Size = New System.Drawing.Size(152, 24)
    Me.btnRequestLic.TabIndex = 3
    Me.btnRequestLic.Text = "btnRequestLic"
    Me.btnRequestLic.UseVisualStyleBackColor = False
    '
    'pnlTop
    '
    Me.pnlTop.Controls.Add(Me.lblTitle)
    Me.pnlTop.Controls.Add(Me.picIcon)
    Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlTop.Location = New System.Drawing.Point(0, 0)
    Me.pnlTop.Name = "pnlTop"
    Me.pnlTop.Size = New System.Drawing.Size(448, 52)
    Me.pnlTop.TabIndex = 11
    '
    'lblTitle
    '
    Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTitle.Location = New System.Drawing.Point(66, 12)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Size = New System.Drawing.Size(283, 30)
    Me.lblTitle.TabIndex = 12
    Me.lblTitle.Text = "Title"
    '
    'picIcon
    '
    Me.picIcon.Location = New System.Drawing.Point(10, 10)
    Me.picIcon.Name = "picIcon"
    Me.picIcon.Size = New System.Drawing.Size(48, 34)
    Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.picIcon.TabIndex = 11
    Me.picIcon.TabStop = False
    '
    'frmLicenseErrrorDialog
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(448, 223)
    Me.ControlBox = False
    Me.Controls.Add(Me.pnlTop)
    Me.Controls.Add(Me.pnlBottom)
    Me.Controls.Add(Me.lblLicID)
    Me.Controls.Add(Me.lblLic)
    Me.Controls.Add(Me.lblLicIDText)
    Me.Controls.Add(Me.lblLicText)
    Me.Controls.Add(Me.lblInfoText)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmLicenseErrrorDialog"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "frmLicenseErrrorDialog"
    Me.pnlBottom.ResumeLayout(False)
    Me.pnlTop.ResumeLayout(False)
    Me.pnlTop.PerformLayout()
    CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
End Class
