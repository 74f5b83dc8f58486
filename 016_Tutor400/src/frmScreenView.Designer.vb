Partial Class frmScreenView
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

	Friend WithEvents ScreenView As ScreenTransfer.ScreenView

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ScreenView = New ScreenTransfer.ScreenView
		Me.SuspendLayout()
		'
		'ScreenView
		'
		Me.ScreenView.BackColor = System.Drawing.Color.Black
		Me.ScreenView.CaptureInputs = False
		Me.ScreenView.DebugTrace = False
		Me.ScreenView.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ScreenView.Location = New System.Drawing.Point(0, 0)
		Me.ScreenView.Name = "ScreenView"
		Me.ScreenView.Size = New System.Drawing.Size(794, 568)
		Me.ScreenView.TabIndex = 0
		Me.ScreenView.TabStop = False
		'
		'frmScreenView
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(794, 568)
		Me.Controls.Add(Me.ScreenView)
		Me.MinimizeBox = False
		Me.Name = "frmScreenView"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Screen from student"
		Me.ResumeLayout(False)

	End Sub

End Class
