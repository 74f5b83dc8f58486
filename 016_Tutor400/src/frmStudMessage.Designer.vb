Partial Class frmStudMessage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gbSend As System.Windows.Forms.GroupBox
    Friend WithEvents cboReceiver As System.Windows.Forms.ComboBox
    Friend WithEvents txtMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnSend As New CmdButton.CmdButton
    Friend WithEvents chkClose As System.Windows.Forms.CheckBox
    Friend WithEvents nupdTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents gbPrev As System.Windows.Forms.GroupBox
    Friend WithEvents lnkClosePrev As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkClearPrev As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents chkCloseWin As System.Windows.Forms.CheckBox
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnCharMap As New CmdButton.CmdButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClose As New CmdButton.CmdButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.gbSend = New System.Windows.Forms.GroupBox()
        Me.chkCloseWin = New System.Windows.Forms.CheckBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.nupdTime = New System.Windows.Forms.NumericUpDown()
        Me.chkClose = New System.Windows.Forms.CheckBox()
        Me.cboReceiver = New System.Windows.Forms.ComboBox()
        Me.txtMessage = New System.Windows.Forms.RichTextBox()
        Me.gbPrev = New System.Windows.Forms.GroupBox()
        Me.lnkClearPrev = New System.Windows.Forms.LinkLabel()
        Me.lnkClosePrev = New System.Windows.Forms.LinkLabel()
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbSend.SuspendLayout()
        CType(Me.nupdTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPrev.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbSend
        '
        Me.gbSend.Controls.Add(Me.chkCloseWin)
        Me.gbSend.Controls.Add(Me.lblTarget)
        Me.gbSend.Controls.Add(Me.nupdTime)
        Me.gbSend.Controls.Add(Me.chkClose)
        Me.gbSend.Controls.Add(Me.cboReceiver)
        Me.gbSend.Controls.Add(Me.txtMessage)
        Me.gbSend.Location = New System.Drawing.Point(8, 10)
        Me.gbSend.Name = "gbSend"
        Me.gbSend.Size = New System.Drawing.Size(360, 232)
        Me.gbSend.TabIndex = 5
        Me.gbSend.TabStop = False
        Me.gbSend.Text = "gbSend"
        '
        'chkCloseWin
        '
        Me.chkCloseWin.Checked = True
        Me.chkCloseWin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCloseWin.Location = New System.Drawing.Point(18, 202)
        Me.chkCloseWin.Name = "chkCloseWin"
        Me.chkCloseWin.Size = New System.Drawing.Size(318, 22)
        Me.chkCloseWin.TabIndex = 9
        Me.chkCloseWin.Text = "chkCloseWin"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(66, 128)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(48, 13)
        Me.lblTarget.TabIndex = 8
        Me.lblTarget.Text = "lblTarget"
        '
        'nupdTime
        '
        Me.nupdTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdTime.Enabled = False
        Me.nupdTime.Location = New System.Drawing.Point(284, 164)
        Me.nupdTime.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nupdTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupdTime.Name = "nupdTime"
        Me.nupdTime.Size = New System.Drawing.Size(54, 20)
        Me.nupdTime.TabIndex = 7
        Me.nupdTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nupdTime.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkClose
        '
        Me.chkClose.Location = New System.Drawing.Point(20, 162)
        Me.chkClose.Name = "chkClose"
        Me.chkClose.Size = New System.Drawing.Size(222, 22)
        Me.chkClose.TabIndex = 6
        Me.chkClose.Text = "chkClose"
        '
        'cboReceiver
        '
        Me.cboReceiver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReceiver.Location = New System.Drawing.Point(170, 126)
        Me.cboReceiver.Name = "cboReceiver"
        Me.cboReceiver.Size = New System.Drawing.Size(168, 21)
        Me.cboReceiver.TabIndex = 5
        '
        'txtMessage
        '
        Me.txtMessage.ContextMenuStrip = Me.ContextMenuStrip1
        Me.txtMessage.Location = New System.Drawing.Point(14, 24)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(334, 88)
        Me.txtMessage.TabIndex = 4
        Me.txtMessage.Text = ""
        '
        'gbPrev
        '
        Me.gbPrev.Controls.Add(Me.lnkClearPrev)
        Me.gbPrev.Controls.Add(Me.lnkClosePrev)
        Me.gbPrev.Location = New System.Drawing.Point(12, 260)
        Me.gbPrev.Name = "gbPrev"
        Me.gbPrev.Size = New System.Drawing.Size(354, 74)
        Me.gbPrev.TabIndex = 6
        Me.gbPrev.TabStop = False
        Me.gbPrev.Text = "gbPrev"
        '
        'lnkClearPrev
        '
        Me.lnkClearPrev.Location = New System.Drawing.Point(16, 40)
        Me.lnkClearPrev.Name = "lnkClearPrev"
        Me.lnkClearPrev.Size = New System.Drawing.Size(276, 20)
        Me.lnkClearPrev.TabIndex = 10
        Me.lnkClearPrev.TabStop = True
        Me.lnkClearPrev.Text = "lnkClearPrev"
        '
        'lnkClosePrev
        '
        Me.lnkClosePrev.Location = New System.Drawing.Point(16, 18)
        Me.lnkClosePrev.Name = "lnkClosePrev"
        Me.lnkClosePrev.Size = New System.Drawing.Size(276, 20)
        Me.lnkClosePrev.TabIndex = 9
        Me.lnkClosePrev.TabStop = True
        Me.lnkClosePrev.Text = "lnkClosePrev"
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(18, 344)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "lblStatus"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(102, 26)
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'frmStudMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(396, 368)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.gbPrev)
        Me.Controls.Add(Me.gbSend)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStudMessage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmStudMessage"
        Me.gbSend.ResumeLayout(False)
        Me.gbSend.PerformLayout()
        CType(Me.nupdTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPrev.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
