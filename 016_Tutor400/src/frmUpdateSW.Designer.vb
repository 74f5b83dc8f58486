<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateSW
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateSW))
        Me.lstStudents = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colIP = New System.Windows.Forms.ColumnHeader
        Me.colUserName = New System.Windows.Forms.ColumnHeader
        Me.colVer = New System.Windows.Forms.ColumnHeader
        Me.lblUpdCaption = New System.Windows.Forms.Label
        Me.lblTutorVer = New System.Windows.Forms.Label
        Me.lnkSelectAll = New System.Windows.Forms.LinkLabel
        Me.lnkRemove = New System.Windows.Forms.LinkLabel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblCaption = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lblVersions = New System.Windows.Forms.Label
        Me.lblServerVer = New System.Windows.Forms.Label
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.pnlCaption.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstStudents
        '
        Me.lstStudents.CheckBoxes = True
        Me.lstStudents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colIP, Me.colUserName, Me.colVer, Me.ColumnHeader1})
        Me.lstStudents.FullRowSelect = True
        Me.lstStudents.HideSelection = False
        Me.lstStudents.Location = New System.Drawing.Point(12, 81)
        Me.lstStudents.Name = "lstStudents"
        Me.lstStudents.Size = New System.Drawing.Size(555, 328)
        Me.lstStudents.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstStudents.TabIndex = 1
        Me.lstStudents.UseCompatibleStateImageBehavior = False
        Me.lstStudents.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 150
        '
        'colIP
        '
        Me.colIP.Text = "IP address"
        Me.colIP.Width = 100
        '
        'colUserName
        '
        Me.colUserName.Text = "User name"
        Me.colUserName.Width = 100
        '
        'colVer
        '
        Me.colVer.Text = "Version"
        Me.colVer.Width = 80
        '
        'lblUpdCaption
        '
        Me.lblUpdCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblUpdCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdCaption.Location = New System.Drawing.Point(573, 105)
        Me.lblUpdCaption.Name = "lblUpdCaption"
        Me.lblUpdCaption.Size = New System.Drawing.Size(288, 36)
        Me.lblUpdCaption.TabIndex = 5
        Me.lblUpdCaption.Text = "lblUpdCaption"
        '
        'lblTutorVer
        '
        Me.lblTutorVer.AutoSize = True
        Me.lblTutorVer.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorVer.Location = New System.Drawing.Point(573, 216)
        Me.lblTutorVer.Name = "lblTutorVer"
        Me.lblTutorVer.Size = New System.Drawing.Size(58, 13)
        Me.lblTutorVer.TabIndex = 6
        Me.lblTutorVer.Text = "lblTutorVer"
        '
        'lnkSelectAll
        '
        Me.lnkSelectAll.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.lnkSelectAll.AutoSize = True
        Me.lnkSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.lnkSelectAll.LinkColor = System.Drawing.Color.Black
        Me.lnkSelectAll.Location = New System.Drawing.Point(180, 409)
        Me.lnkSelectAll.Name = "lnkSelectAll"
        Me.lnkSelectAll.Size = New System.Drawing.Size(62, 13)
        Me.lnkSelectAll.TabIndex = 7
        Me.lnkSelectAll.TabStop = True
        Me.lnkSelectAll.Text = "lnkSelectAll"
        Me.lnkSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkRemove
        '
        Me.lnkRemove.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.lnkRemove.AutoSize = True
        Me.lnkRemove.BackColor = System.Drawing.Color.Transparent
        Me.lnkRemove.LinkColor = System.Drawing.Color.Black
        Me.lnkRemove.Location = New System.Drawing.Point(108, 417)
        Me.lnkRemove.Name = "lnkRemove"
        Me.lnkRemove.Size = New System.Drawing.Size(61, 13)
        Me.lnkRemove.TabIndex = 10
        Me.lnkRemove.TabStop = True
        Me.lnkRemove.Text = "lnkRemove"
        Me.lnkRemove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lnkRemove.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 10000
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblInfo)
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(12, 12)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(521, 51)
        Me.pnlCaption.TabIndex = 12
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(26, 23)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(35, 13)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Text = "lblInfo"
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(23, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(72, 15)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "lblCaption"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Location = New System.Drawing.Point(12, 444)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(657, 34)
        Me.pnlBottom.TabIndex = 17
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(132, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 14
        Me.lblStatus.Text = "lblStatus"
        Me.lblStatus.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Status"
        Me.ColumnHeader1.Width = 120
        '
        'lblVersions
        '
        Me.lblVersions.AutoSize = True
        Me.lblVersions.BackColor = System.Drawing.Color.Transparent
        Me.lblVersions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersions.Location = New System.Drawing.Point(573, 180)
        Me.lblVersions.Name = "lblVersions"
        Me.lblVersions.Size = New System.Drawing.Size(68, 13)
        Me.lblVersions.TabIndex = 18
        Me.lblVersions.Text = "lblVersions"
        '
        'lblServerVer
        '
        Me.lblServerVer.AutoSize = True
        Me.lblServerVer.BackColor = System.Drawing.Color.Transparent
        Me.lblServerVer.Location = New System.Drawing.Point(573, 241)
        Me.lblServerVer.Name = "lblServerVer"
        Me.lblServerVer.Size = New System.Drawing.Size(64, 13)
        Me.lblServerVer.TabIndex = 19
        Me.lblServerVer.Text = "lblServerVer"
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'frmUpdateSW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(884, 499)
        Me.Controls.Add(Me.lblServerVer)
        Me.Controls.Add(Me.lblVersions)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlCaption)
        Me.Controls.Add(Me.lnkRemove)
        Me.Controls.Add(Me.lnkSelectAll)
        Me.Controls.Add(Me.lblTutorVer)
        Me.Controls.Add(Me.lblUpdCaption)
        Me.Controls.Add(Me.lstStudents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdateSW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmUpdateSW"
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstStudents As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colUserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblUpdCaption As System.Windows.Forms.Label
    Friend WithEvents lblTutorVer As System.Windows.Forms.Label
    Friend WithEvents lnkSelectAll As System.Windows.Forms.LinkLabel
    Friend WithEvents colVer As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents lnkRemove As System.Windows.Forms.LinkLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents pnlCaption As System.Windows.Forms.Panel
    Private WithEvents lblInfo As System.Windows.Forms.Label
    Private WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblVersions As System.Windows.Forms.Label
    Friend WithEvents lblServerVer As System.Windows.Forms.Label
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
