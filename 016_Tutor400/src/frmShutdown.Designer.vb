<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShutdown
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Friend WithEvents lblCaption As System.Windows.Forms.Label
  Friend WithEvents chkSave As System.Windows.Forms.CheckBox
  Friend WithEvents pnlBottom As System.Windows.Forms.Panel
  Friend WithEvents gbControls As System.Windows.Forms.GroupBox

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lblCaption = New System.Windows.Forms.Label()
    Me.gbControls = New System.Windows.Forms.GroupBox()
    Me.chkSave = New System.Windows.Forms.CheckBox()
    Me.pnlBottom = New System.Windows.Forms.Panel()
    Me.gbControls.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblCaption
    '
    Me.lblCaption.BackColor = System.Drawing.Color.Transparent
    Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCaption.Location = New System.Drawing.Point(28, 21)
    Me.lblCaption.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
    Me.lblCaption.Name = "lblCaption"
    Me.lblCaption.Size = New System.Drawing.Size(418, 42)
    Me.lblCaption.TabIndex = 4
    Me.lblCaption.Text = "lblCaption"
    '
    'gbControls
    '
    Me.gbControls.Controls.Add(Me.chkSave)
    Me.gbControls.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.gbControls.Location = New System.Drawing.Point(21, 63)
    Me.gbControls.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
    Me.gbControls.Name = "gbControls"
    Me.gbControls.Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
    Me.gbControls.Size = New System.Drawing.Size(425, 189)
    Me.gbControls.TabIndex = 5
    Me.gbControls.TabStop = False
    Me.gbControls.Text = "gbControls"
    '
    'chkSave
    '
    Me.chkSave.BackColor = System.Drawing.Color.Transparent
    Me.chkSave.Checked = True
    Me.chkSave.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkSave.Location = New System.Drawing.Point(7, 122)
    Me.chkSave.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
    Me.chkSave.Name = "chkSave"
    Me.chkSave.Size = New System.Drawing.Size(408, 52)
    Me.chkSave.TabIndex = 4
    Me.chkSave.Text = "chkSave"
    Me.chkSave.UseVisualStyleBackColor = False
    '
    'pnlBottom
    '
    Me.pnlBottom.Location = New System.Drawing.Point(21, 285)
    Me.pnlBottom.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
    Me.pnlBottom.Name = "pnlBottom"
    Me.pnlBottom.Size = New System.Drawing.Size(292, 58)
    Me.pnlBottom.TabIndex = 44
    '
    'frmShutdown
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(168.0!, 168.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(467, 408)
    Me.Controls.Add(Me.pnlBottom)
    Me.Controls.Add(Me.gbControls)
    Me.Controls.Add(Me.lblCaption)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmShutdown"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "frmShutdown"
    Me.gbControls.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents btnShutdown As New CmdButton.CmdButton()
  Friend WithEvents btnLogoff As New CmdButton.CmdButton()
  Friend WithEvents btnRestart As New CmdButton.CmdButton()
  Friend WithEvents btnClose As New CmdButton.CmdButton()
End Class
