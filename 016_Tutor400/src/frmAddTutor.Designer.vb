Option Strict On
Option Explicit On

Partial Class frmAddTutor
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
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
	Friend WithEvents lblTutorDir As System.Windows.Forms.Label
	Friend WithEvents lblTutorDirTxt As System.Windows.Forms.Label
	Friend WithEvents txtTutorName As System.Windows.Forms.TextBox
	Friend WithEvents dlgClassFile As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents lblTutorNametxt As System.Windows.Forms.Label
	Friend WithEvents lblTutorFile As System.Windows.Forms.Label
	Friend WithEvents lblCaptionInfo As System.Windows.Forms.Label
	Friend WithEvents pnlCaption As System.Windows.Forms.Panel
	Friend WithEvents lblCaption As System.Windows.Forms.Label
	Friend WithEvents pnlBottom As System.Windows.Forms.Panel
	Friend WithEvents lblTutorFileFullname As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddTutor))
		Me.lblTutorDir = New System.Windows.Forms.Label()
		Me.lblTutorDirTxt = New System.Windows.Forms.Label()
		Me.txtTutorName = New System.Windows.Forms.TextBox()
		Me.dlgClassFile = New System.Windows.Forms.FolderBrowserDialog()
		Me.lblTutorNametxt = New System.Windows.Forms.Label()
		Me.lblTutorFile = New System.Windows.Forms.Label()
		Me.lblCaptionInfo = New System.Windows.Forms.Label()
		Me.lblTutorFileFullname = New System.Windows.Forms.Label()
		Me.pnlCaption = New System.Windows.Forms.Panel()
		Me.lblCaption = New System.Windows.Forms.Label()
		Me.pnlBottom = New System.Windows.Forms.Panel()
		Me.pnlCaption.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblTutorDir
		'
		Me.lblTutorDir.BackColor = System.Drawing.Color.Transparent
		Me.lblTutorDir.Location = New System.Drawing.Point(34, 180)
		Me.lblTutorDir.Name = "lblTutorDir"
		Me.lblTutorDir.Size = New System.Drawing.Size(390, 34)
		Me.lblTutorDir.TabIndex = 28
		Me.lblTutorDir.Text = "lblTutorDir"
		'
		'lblTutorDirTxt
		'
		Me.lblTutorDirTxt.AutoSize = True
		Me.lblTutorDirTxt.BackColor = System.Drawing.Color.Transparent
		Me.lblTutorDirTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTutorDirTxt.Location = New System.Drawing.Point(34, 154)
		Me.lblTutorDirTxt.Name = "lblTutorDirTxt"
		Me.lblTutorDirTxt.Size = New System.Drawing.Size(84, 13)
		Me.lblTutorDirTxt.TabIndex = 27
		Me.lblTutorDirTxt.Text = "lblTutorDirTxt"
		Me.lblTutorDirTxt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtTutorName
		'
		Me.txtTutorName.BackColor = System.Drawing.Color.WhiteSmoke
		Me.txtTutorName.Location = New System.Drawing.Point(34, 120)
		Me.txtTutorName.Name = "txtTutorName"
		Me.txtTutorName.Size = New System.Drawing.Size(300, 20)
		Me.txtTutorName.TabIndex = 25
		Me.txtTutorName.Text = "txtTutorName"
		'
		'lblTutorNametxt
		'
		Me.lblTutorNametxt.AutoSize = True
		Me.lblTutorNametxt.BackColor = System.Drawing.Color.Transparent
		Me.lblTutorNametxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTutorNametxt.Location = New System.Drawing.Point(32, 96)
		Me.lblTutorNametxt.Name = "lblTutorNametxt"
		Me.lblTutorNametxt.Size = New System.Drawing.Size(96, 13)
		Me.lblTutorNametxt.TabIndex = 26
		Me.lblTutorNametxt.Text = "lblTutorNametxt"
		Me.lblTutorNametxt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblTutorFile
		'
		Me.lblTutorFile.AutoSize = True
		Me.lblTutorFile.BackColor = System.Drawing.Color.Transparent
		Me.lblTutorFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTutorFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTutorFile.Location = New System.Drawing.Point(34, 240)
		Me.lblTutorFile.Name = "lblTutorFile"
		Me.lblTutorFile.Size = New System.Drawing.Size(70, 13)
		Me.lblTutorFile.TabIndex = 33
		Me.lblTutorFile.Text = "lblTutorFile"
		Me.lblTutorFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblCaptionInfo
		'
		Me.lblCaptionInfo.BackColor = System.Drawing.Color.Transparent
		Me.lblCaptionInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCaptionInfo.Location = New System.Drawing.Point(32, 40)
		Me.lblCaptionInfo.Name = "lblCaptionInfo"
		Me.lblCaptionInfo.Size = New System.Drawing.Size(394, 38)
		Me.lblCaptionInfo.TabIndex = 35
		Me.lblCaptionInfo.Text = "lblCaptionInfo"
		Me.lblCaptionInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblTutorFileFullname
		'
		Me.lblTutorFileFullname.BackColor = System.Drawing.Color.Transparent
		Me.lblTutorFileFullname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTutorFileFullname.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTutorFileFullname.Location = New System.Drawing.Point(40, 266)
		Me.lblTutorFileFullname.Name = "lblTutorFileFullname"
		Me.lblTutorFileFullname.Size = New System.Drawing.Size(384, 32)
		Me.lblTutorFileFullname.TabIndex = 36
		Me.lblTutorFileFullname.Text = "lblTutorFileFullname"
		'
		'pnlCaption
		'
		Me.pnlCaption.Controls.Add(Me.lblCaption)
		Me.pnlCaption.Location = New System.Drawing.Point(14, 2)
		Me.pnlCaption.Name = "pnlCaption"
		Me.pnlCaption.Size = New System.Drawing.Size(387, 28)
		Me.pnlCaption.TabIndex = 37
		'
		'lblCaption
		'
		Me.lblCaption.AutoSize = True
		Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCaption.Location = New System.Drawing.Point(17, 7)
		Me.lblCaption.Name = "lblCaption"
		Me.lblCaption.Size = New System.Drawing.Size(72, 15)
		Me.lblCaption.TabIndex = 1
		Me.lblCaption.Text = "lblCaption"
		'
		'pnlBottom
		'
		Me.pnlBottom.Location = New System.Drawing.Point(37, 320)
		Me.pnlBottom.Name = "pnlBottom"
		Me.pnlBottom.Size = New System.Drawing.Size(356, 37)
		Me.pnlBottom.TabIndex = 38
		'
		'frmAddTutor
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(446, 380)
		Me.Controls.Add(Me.pnlBottom)
		Me.Controls.Add(Me.pnlCaption)
		Me.Controls.Add(Me.lblTutorFileFullname)
		Me.Controls.Add(Me.lblCaptionInfo)
		Me.Controls.Add(Me.lblTutorFile)
		Me.Controls.Add(Me.lblTutorDir)
		Me.Controls.Add(Me.lblTutorDirTxt)
		Me.Controls.Add(Me.txtTutorName)
		Me.Controls.Add(Me.lblTutorNametxt)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAddTutor"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "frmAddTutor"
		Me.pnlCaption.ResumeLayout(False)
		Me.pnlCaption.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
