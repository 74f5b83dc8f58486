<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlTimerView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlTimerView))
        Me.chkStopActivity = New System.Windows.Forms.CheckBox()
        Me.numMinutes = New System.Windows.Forms.NumericUpDown()
        Me.numSeconds = New System.Windows.Forms.NumericUpDown()
        Me.numHours = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlStartButton = New System.Windows.Forms.Panel()
        Me.lblActiveTimer = New System.Windows.Forms.Label()
        Me.lblActiveTimerValue = New System.Windows.Forms.Label()
        CType(Me.numMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHours, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkStopActivity
        '
        resources.ApplyResources(Me.chkStopActivity, "chkStopActivity")
        Me.chkStopActivity.Checked = True
        Me.chkStopActivity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStopActivity.Name = "chkStopActivity"
        Me.chkStopActivity.UseVisualStyleBackColor = True
        '
        'numMinutes
        '
        resources.ApplyResources(Me.numMinutes, "numMinutes")
        Me.numMinutes.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.numMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.numMinutes.Name = "numMinutes"
        Me.numMinutes.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'numSeconds
        '
        resources.ApplyResources(Me.numSeconds, "numSeconds")
        Me.numSeconds.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.numSeconds.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.numSeconds.Name = "numSeconds"
        '
        'numHours
        '
        resources.ApplyResources(Me.numHours, "numHours")
        Me.numHours.Maximum = New Decimal(New Integer() {240, 0, 0, 0})
        Me.numHours.Name = "numHours"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'pnlStartButton
        '
        resources.ApplyResources(Me.pnlStartButton, "pnlStartButton")
        Me.pnlStartButton.BackColor = System.Drawing.Color.Silver
        Me.pnlStartButton.Name = "pnlStartButton"
        '
        'lblActiveTimer
        '
        resources.ApplyResources(Me.lblActiveTimer, "lblActiveTimer")
        Me.lblActiveTimer.Name = "lblActiveTimer"
        '
        'lblActiveTimerValue
        '
        Me.lblActiveTimerValue.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblActiveTimerValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblActiveTimerValue, "lblActiveTimerValue")
        Me.lblActiveTimerValue.Name = "lblActiveTimerValue"
        '
        'ctrlTimerView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblActiveTimerValue)
        Me.Controls.Add(Me.lblActiveTimer)
        Me.Controls.Add(Me.pnlStartButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numHours)
        Me.Controls.Add(Me.numSeconds)
        Me.Controls.Add(Me.numMinutes)
        Me.Controls.Add(Me.chkStopActivity)
        Me.Name = "ctrlTimerView"
        CType(Me.numMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHours, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkStopActivity As System.Windows.Forms.CheckBox
    Friend WithEvents numMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents numSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHours As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlStartButton As System.Windows.Forms.Panel
    Friend WithEvents lblActiveTimer As System.Windows.Forms.Label
    Friend WithEvents lblActiveTimerValue As System.Windows.Forms.Label

End Class
