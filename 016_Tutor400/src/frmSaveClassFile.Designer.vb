Partial Public Class frmSaveClassfile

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents SaveDlg As SaveFileDialog
    Friend WithEvents lblFileName As Label
    Friend WithEvents lblPath As Label
    Friend WithEvents chkTemplate As CheckBox
    Friend WithEvents lblCaptionInfo As Label
    Friend WithEvents lblClassNameCaption As Label
    Friend WithEvents txtClassName As TextBox
    Friend WithEvents lblFileNameCaption As Label
    Friend WithEvents lblPathCaption As Label
    Friend WithEvents lblWait As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaveClassfile))
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblClassNameCaption = New System.Windows.Forms.Label()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.chkTemplate = New System.Windows.Forms.CheckBox()
        Me.lblCaptionInfo = New System.Windows.Forms.Label()
        Me.txtClassName = New System.Windows.Forms.TextBox()
        Me.lblFileNameCaption = New System.Windows.Forms.Label()
        Me.lblPathCaption = New System.Windows.Forms.Label()
        Me.lblWait = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.BackColor = System.Drawing.Color.Transparent
        Me.lblFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(16, 136)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(61, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "lblFileName"
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblClassNameCaption
        '
        Me.lblClassNameCaption.AutoSize = True
        Me.lblClassNameCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblClassNameCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClassNameCaption.Location = New System.Drawing.Point(16, 62)
        Me.lblClassNameCaption.Name = "lblClassNameCaption"
        Me.lblClassNameCaption.Size = New System.Drawing.Size(125, 13)
        Me.lblClassNameCaption.TabIndex = 3
        Me.lblClassNameCaption.Text = "lblClassNameCaption"
        Me.lblClassNameCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPath
        '
        Me.lblPath.BackColor = System.Drawing.Color.Transparent
        Me.lblPath.Location = New System.Drawing.Point(18, 182)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(39, 16)
        Me.lblPath.TabIndex = 4
        Me.lblPath.Text = "lblPath"
        '
        'chkTemplate
        '
        Me.chkTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTemplate.BackColor = System.Drawing.Color.Transparent
        Me.chkTemplate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTemplate.Location = New System.Drawing.Point(18, 210)
        Me.chkTemplate.Name = "chkTemplate"
        Me.chkTemplate.Size = New System.Drawing.Size(478, 22)
        Me.chkTemplate.TabIndex = 10
        Me.chkTemplate.Text = "chkTemplate"
        Me.chkTemplate.UseVisualStyleBackColor = False
        '
        'lblCaptionInfo
        '
        Me.lblCaptionInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblCaptionInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaptionInfo.Location = New System.Drawing.Point(16, 16)
        Me.lblCaptionInfo.Name = "lblCaptionInfo"
        Me.lblCaptionInfo.Size = New System.Drawing.Size(430, 36)
        Me.lblCaptionInfo.TabIndex = 36
        Me.lblCaptionInfo.Text = "lblCaptionInfo"
        '
        'txtClassName
        '
        Me.txtClassName.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtClassName.Location = New System.Drawing.Point(16, 80)
        Me.txtClassName.Name = "txtClassName"
        Me.txtClassName.Size = New System.Drawing.Size(430, 29)
        Me.txtClassName.TabIndex = 37
        Me.txtClassName.Text = "txtClassName"
        '
        'lblFileNameCaption
        '
        Me.lblFileNameCaption.AutoSize = True
        Me.lblFileNameCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblFileNameCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileNameCaption.Location = New System.Drawing.Point(18, 118)
        Me.lblFileNameCaption.Name = "lblFileNameCaption"
        Me.lblFileNameCaption.Size = New System.Drawing.Size(115, 13)
        Me.lblFileNameCaption.TabIndex = 38
        Me.lblFileNameCaption.Text = "lblFileNameCaption"
        Me.lblFileNameCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPathCaption
        '
        Me.lblPathCaption.AutoSize = True
        Me.lblPathCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblPathCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPathCaption.Location = New System.Drawing.Point(18, 166)
        Me.lblPathCaption.Name = "lblPathCaption"
        Me.lblPathCaption.Size = New System.Drawing.Size(89, 13)
        Me.lblPathCaption.TabIndex = 39
        Me.lblPathCaption.Text = "lblPathCaption"
        Me.lblPathCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWait
        '
        Me.lblWait.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWait.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.Color.White
        Me.lblWait.Location = New System.Drawing.Point(158, 114)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(342, 74)
        Me.lblWait.TabIndex = 40
        Me.lblWait.Text = "lblWait"
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWait.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(83, 16)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(336, 28)
        Me.pnlCaption.TabIndex = 44
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(157, 7)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(72, 15)
        Me.lblCaption.TabIndex = 2
        Me.lblCaption.Text = "lblCaption"
        '
        'pnlBottom
        '
        Me.pnlBottom.Location = New System.Drawing.Point(46, 238)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(356, 23)
        Me.pnlBottom.TabIndex = 45
        '
        'frmSaveClassfile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(514, 301)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlCaption)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.lblPathCaption)
        Me.Controls.Add(Me.lblFileNameCaption)
        Me.Controls.Add(Me.txtClassName)
        Me.Controls.Add(Me.lblClassNameCaption)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.lblCaptionInfo)
        Me.Controls.Add(Me.chkTemplate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaveClassfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
