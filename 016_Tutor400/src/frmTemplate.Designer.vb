Option Strict Off
Option Explicit On

Partial Public Class frmTemplate
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Public Sub New()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.pnlBottom = New System.Windows.Forms.Panel()
		Me.btnClose = New System.Windows.Forms.Button()
		Me.pnlTop = New System.Windows.Forms.Panel()
		Me.lblInfoText = New System.Windows.Forms.Label()
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.pnlBottom.SuspendLayout()
		Me.pnlTop.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlBottom
		'
		Me.pnlBottom.Controls.Add(Me.btnClose)
		Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlBottom.Location = New System.Drawing.Point(0, 457)
		Me.pnlBottom.Name = "pnlBottom"
		Me.pnlBottom.Size = New System.Drawing.Size(776, 45)
		Me.pnlBottom.TabIndex = 9
		'
		'btnClose
		'
		Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnClose.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.btnClose.Location = New System.Drawing.Point(673, 11)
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
		Me.pnlTop.Size = New System.Drawing.Size(776, 92)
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
		Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.Location = New System.Drawing.Point(21, 19)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Size = New System.Drawing.Size(45, 13)
		Me.lblTitle.TabIndex = 12
		Me.lblTitle.Text = "lblTitle"
		'
		'frmStudSettings
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(776, 502)
		Me.Controls.Add(Me.pnlTop)
		Me.Controls.Add(Me.pnlBottom)
		Me.Name = "frmStudSettings"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmStudSettings"
		Me.pnlBottom.ResumeLayout(False)
		Me.pnlTop.ResumeLayout(False)
		Me.pnlTop.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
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

	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents pnlBottom As System.Windows.Forms.Panel
	Friend WithEvents btnClose As System.Windows.Forms.Button
	Friend WithEvents pnlTop As System.Windows.Forms.Panel
	Friend WithEvents lblInfoText As System.Windows.Forms.Label
	Friend WithEvents lblTitle As System.Windows.Forms.Label
#End Region 
End Class
