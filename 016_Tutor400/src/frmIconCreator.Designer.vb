<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIconCreator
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
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblCaptionInfo = New System.Windows.Forms.Label()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblPCName = New System.Windows.Forms.Label()
        Me.txtPCName = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtLoginName = New System.Windows.Forms.TextBox()
        Me.lblLoginName = New System.Windows.Forms.Label()
        Me.txtMAC = New System.Windows.Forms.TextBox()
        Me.lblMAC = New System.Windows.Forms.Label()
        Me.chkClearInputs = New System.Windows.Forms.CheckBox()
        Me.chkWarnDuplicates = New System.Windows.Forms.CheckBox()
        Me.pnlCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCaptionInfo)
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(12, 12)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(356, 63)
        Me.pnlCaption.TabIndex = 2
        '
        'lblCaptionInfo
        '
        Me.lblCaptionInfo.Location = New System.Drawing.Point(28, 35)
        Me.lblCaptionInfo.Name = "lblCaptionInfo"
        Me.lblCaptionInfo.Size = New System.Drawing.Size(230, 26)
        Me.lblCaptionInfo.TabIndex = 1
        Me.lblCaptionInfo.Text = "lblCaptionInfo"
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(13, 9)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(78, 16)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "lblCaption"
        '
        'pnlBottom
        '
        Me.pnlBottom.Location = New System.Drawing.Point(12, 327)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(356, 37)
        Me.pnlBottom.TabIndex = 6
        '
        'lblPCName
        '
        Me.lblPCName.AutoSize = True
        Me.lblPCName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPCName.Location = New System.Drawing.Point(25, 145)
        Me.lblPCName.Name = "lblPCName"
        Me.lblPCName.Size = New System.Drawing.Size(68, 13)
        Me.lblPCName.TabIndex = 7
        Me.lblPCName.Text = "lblPCName"
        '
        'txtPCName
        '
        Me.txtPCName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPCName.Location = New System.Drawing.Point(23, 161)
        Me.txtPCName.Name = "txtPCName"
        Me.txtPCName.Size = New System.Drawing.Size(245, 20)
        Me.txtPCName.TabIndex = 1
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(23, 114)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(245, 20)
        Me.txtName.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(25, 98)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(52, 13)
        Me.lblName.TabIndex = 9
        Me.lblName.Text = "lblName"
        '
        'txtLoginName
        '
        Me.txtLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoginName.Location = New System.Drawing.Point(23, 208)
        Me.txtLoginName.Name = "txtLoginName"
        Me.txtLoginName.Size = New System.Drawing.Size(245, 20)
        Me.txtLoginName.TabIndex = 2
        '
        'lblLoginName
        '
        Me.lblLoginName.AutoSize = True
        Me.lblLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoginName.Location = New System.Drawing.Point(25, 192)
        Me.lblLoginName.Name = "lblLoginName"
        Me.lblLoginName.Size = New System.Drawing.Size(83, 13)
        Me.lblLoginName.TabIndex = 11
        Me.lblLoginName.Text = "lblLoginName"
        '
        'txtMAC
        '
        Me.txtMAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMAC.Location = New System.Drawing.Point(23, 255)
        Me.txtMAC.Name = "txtMAC"
        Me.txtMAC.Size = New System.Drawing.Size(245, 20)
        Me.txtMAC.TabIndex = 12
        '
        'lblMAC
        '
        Me.lblMAC.AutoSize = True
        Me.lblMAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMAC.Location = New System.Drawing.Point(25, 239)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(46, 13)
        Me.lblMAC.TabIndex = 13
        Me.lblMAC.Text = "lblMAC"
        '
        'chkClearInputs
        '
        Me.chkClearInputs.AutoSize = True
        Me.chkClearInputs.Checked = True
        Me.chkClearInputs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClearInputs.Location = New System.Drawing.Point(23, 281)
        Me.chkClearInputs.Name = "chkClearInputs"
        Me.chkClearInputs.Size = New System.Drawing.Size(97, 17)
        Me.chkClearInputs.TabIndex = 14
        Me.chkClearInputs.Text = "chkClearInputs"
        Me.chkClearInputs.UseVisualStyleBackColor = True
        '
        'chkWarnDuplicates
        '
        Me.chkWarnDuplicates.Checked = True
        Me.chkWarnDuplicates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWarnDuplicates.Location = New System.Drawing.Point(23, 304)
        Me.chkWarnDuplicates.Name = "chkWarnDuplicates"
        Me.chkWarnDuplicates.Size = New System.Drawing.Size(97, 17)
        Me.chkWarnDuplicates.TabIndex = 15
        Me.chkWarnDuplicates.Text = "chkWarnDuplicates"
        Me.chkWarnDuplicates.UseVisualStyleBackColor = True
        '
        'frmIconCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(380, 376)
        Me.Controls.Add(Me.chkWarnDuplicates)
        Me.Controls.Add(Me.chkClearInputs)
        Me.Controls.Add(Me.txtMAC)
        Me.Controls.Add(Me.lblMAC)
        Me.Controls.Add(Me.txtLoginName)
        Me.Controls.Add(Me.lblLoginName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtPCName)
        Me.Controls.Add(Me.lblPCName)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmIconCreator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmIconCreator"
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaptionInfo As System.Windows.Forms.Label
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lblPCName As System.Windows.Forms.Label
    Friend WithEvents txtPCName As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtLoginName As System.Windows.Forms.TextBox
    Friend WithEvents lblLoginName As System.Windows.Forms.Label
    Friend WithEvents txtMAC As System.Windows.Forms.TextBox
    Friend WithEvents lblMAC As System.Windows.Forms.Label
    Friend WithEvents chkClearInputs As System.Windows.Forms.CheckBox
    Friend WithEvents chkWarnDuplicates As System.Windows.Forms.CheckBox
End Class
