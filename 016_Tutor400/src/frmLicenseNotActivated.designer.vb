Partial Class frmLicenseNotActivated
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlClose As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnUseWithoutLicense As System.Windows.Forms.Button
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlClose = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnUseWithoutLicense = New System.Windows.Forms.Button()
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.pnlClose.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlClose
        '
        Me.pnlClose.Controls.Add(Me.lblInfo)
        Me.pnlClose.Controls.Add(Me.picIcon)
        Me.pnlClose.Controls.Add(Me.lblTitle)
        Me.pnlClose.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClose.Location = New System.Drawing.Point(0, 0)
        Me.pnlClose.Name = "pnlClose"
        Me.pnlClose.Size = New System.Drawing.Size(408, 200)
        Me.pnlClose.TabIndex = 16
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(88, 49)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(297, 128)
        Me.lblInfo.TabIndex = 21
        Me.lblInfo.Text = "lblInfo"
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(12, 16)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(48, 34)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabIndex = 20
        Me.picIcon.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(85, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(299, 36)
        Me.lblTitle.TabIndex = 16
        Me.lblTitle.Text = "lblTitle"
        Me.lblTitle.Visible = False
        '
        'btnUseWithoutLicense
        '
        Me.btnUseWithoutLicense.Location = New System.Drawing.Point(214, 206)
        Me.btnUseWithoutLicense.Name = "btnUseWithoutLicense"
        Me.btnUseWithoutLicense.Size = New System.Drawing.Size(170, 24)
        Me.btnUseWithoutLicense.TabIndex = 17
        Me.btnUseWithoutLicense.Text = "btnUseWithoutLicense"
        Me.btnUseWithoutLicense.UseVisualStyleBackColor = True
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(12, 206)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(179, 24)
        Me.btnActivate.TabIndex = 17
        Me.btnActivate.Text = "btnActivate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'frmLicenseNotActivated
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(408, 242)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnUseWithoutLicense)
        Me.Controls.Add(Me.pnlClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenseNotActivated"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmLicenseNotActivated"
        Me.pnlClose.ResumeLayout(False)
        Me.pnlClose.PerformLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
