<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileCloseDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkDeleteFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowSave As System.Windows.Forms.CheckBox
    Friend WithEvents gbChoises As System.Windows.Forms.GroupBox
    Friend WithEvents pnlCloseType As System.Windows.Forms.Panel
    Friend WithEvents rbCloseFiles As System.Windows.Forms.RadioButton
    Friend WithEvents rbLeaveFiles As System.Windows.Forms.RadioButton
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbChoises = New System.Windows.Forms.GroupBox()
        Me.chkDeleteFile = New System.Windows.Forms.CheckBox()
        Me.chkAllowSave = New System.Windows.Forms.CheckBox()
        Me.pnlCloseType = New System.Windows.Forms.Panel()
        Me.rbLeaveFiles = New System.Windows.Forms.RadioButton()
        Me.rbCloseFiles = New System.Windows.Forms.RadioButton()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.gbChoises.SuspendLayout()
        Me.pnlCloseType.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbChoises
        '
        Me.gbChoises.Controls.Add(Me.chkDeleteFile)
        Me.gbChoises.Controls.Add(Me.chkAllowSave)
        Me.gbChoises.Location = New System.Drawing.Point(8, 144)
        Me.gbChoises.Name = "gbChoises"
        Me.gbChoises.Size = New System.Drawing.Size(384, 68)
        Me.gbChoises.TabIndex = 3
        Me.gbChoises.TabStop = False
        '
        'chkDeleteFile
        '
        Me.chkDeleteFile.Location = New System.Drawing.Point(8, 40)
        Me.chkDeleteFile.Name = "chkDeleteFile"
        Me.chkDeleteFile.Size = New System.Drawing.Size(368, 16)
        Me.chkDeleteFile.TabIndex = 3
        Me.chkDeleteFile.Text = "chkDeleteFile"
        '
        'chkAllowSave
        '
        Me.chkAllowSave.Checked = True
        Me.chkAllowSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowSave.Location = New System.Drawing.Point(8, 16)
        Me.chkAllowSave.Name = "chkAllowSave"
        Me.chkAllowSave.Size = New System.Drawing.Size(368, 16)
        Me.chkAllowSave.TabIndex = 2
        Me.chkAllowSave.Text = "chkAllowSave"
        '
        'pnlCloseType
        '
        Me.pnlCloseType.Controls.Add(Me.rbLeaveFiles)
        Me.pnlCloseType.Controls.Add(Me.rbCloseFiles)
        Me.pnlCloseType.Location = New System.Drawing.Point(8, 80)
        Me.pnlCloseType.Name = "pnlCloseType"
        Me.pnlCloseType.Size = New System.Drawing.Size(384, 56)
        Me.pnlCloseType.TabIndex = 4
        Me.pnlCloseType.Visible = False
        '
        'rbLeaveFiles
        '
        Me.rbLeaveFiles.Location = New System.Drawing.Point(8, 30)
        Me.rbLeaveFiles.Name = "rbLeaveFiles"
        Me.rbLeaveFiles.Size = New System.Drawing.Size(368, 24)
        Me.rbLeaveFiles.TabIndex = 1
        Me.rbLeaveFiles.Text = "rbLeaveFiles"
        '
        'rbCloseFiles
        '
        Me.rbCloseFiles.Checked = True
        Me.rbCloseFiles.Location = New System.Drawing.Point(8, 6)
        Me.rbCloseFiles.Name = "rbCloseFiles"
        Me.rbCloseFiles.Size = New System.Drawing.Size(368, 24)
        Me.rbCloseFiles.TabIndex = 0
        Me.rbCloseFiles.TabStop = True
        Me.rbCloseFiles.Text = "rbCloseFiles"
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblInfo)
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(8, 8)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(376, 64)
        Me.pnlCaption.TabIndex = 6
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(8, 24)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(376, 30)
        Me.lblInfo.TabIndex = 6
        Me.lblInfo.Text = "lblInfo"
        Me.lblInfo.Visible = False
        '
        'lblCaption
        '
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(376, 28)
        Me.lblCaption.TabIndex = 3
        Me.lblCaption.Text = "lblCaption"
        '
        'pnlBottom
        '
        Me.pnlBottom.Location = New System.Drawing.Point(19, 272)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(327, 43)
        Me.pnlBottom.TabIndex = 7
        '
        'frmFileCloseDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(402, 360)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlCaption)
        Me.Controls.Add(Me.pnlCloseType)
        Me.Controls.Add(Me.gbChoises)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileCloseDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmFileCloseDialog"
        Me.gbChoises.ResumeLayout(False)
        Me.pnlCloseType.ResumeLayout(False)
        Me.pnlCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
