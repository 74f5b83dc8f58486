<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplashScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAppName = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblLicUser = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblAppName
        '
        Me.lblAppName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppName.Location = New System.Drawing.Point(20, 30)
        Me.lblAppName.Size = New System.Drawing.Size(360, 30)
        Me.lblAppName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblAppName.TabIndex = 0
        Me.lblAppName.Name = "lblAppName"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(20, 70)
        Me.lblVersion.Size = New System.Drawing.Size(360, 18)
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Name = "lblVersion"
        '
        'lblLicUser
        '
        Me.lblLicUser.Location = New System.Drawing.Point(20, 110)
        Me.lblLicUser.Size = New System.Drawing.Size(360, 36)
        Me.lblLicUser.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLicUser.TabIndex = 2
        Me.lblLicUser.Name = "lblLicUser"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(20, 160)
        Me.lblStatus.Size = New System.Drawing.Size(360, 18)
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Name = "lblStatus"
        '
        'frmSplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(400, 200)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSplashScreen"
        Me.Controls.Add(Me.lblAppName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblLicUser)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "frmSplashScreen"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAppName As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblLicUser As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
