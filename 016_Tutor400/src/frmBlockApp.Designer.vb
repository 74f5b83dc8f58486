Imports CmdButton

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBlockApp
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
        Me.components = New System.ComponentModel.Container()
        Me.gbDenied = New System.Windows.Forms.GroupBox()
        Me.lstDeniedApps = New System.Windows.Forms.ListView()
        Me.lblDenied = New System.Windows.Forms.Label()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.cboTarget = New System.Windows.Forms.ComboBox()
        Me.gbAllowed = New System.Windows.Forms.GroupBox()
        Me.lstAllowedApps = New System.Windows.Forms.ListView()
        Me.lblAllowed = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.gbDenied.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.gbAllowed.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDenied
        '
        Me.gbDenied.Controls.Add(Me.lstDeniedApps)
        Me.gbDenied.Controls.Add(Me.lblDenied)
        Me.gbDenied.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDenied.Location = New System.Drawing.Point(15, 99)
        Me.gbDenied.Name = "gbDenied"
        Me.gbDenied.Size = New System.Drawing.Size(420, 211)
        Me.gbDenied.TabIndex = 15
        Me.gbDenied.TabStop = False
        Me.gbDenied.Text = "gbDenied"
        '
        'lstDeniedApps
        '
        Me.lstDeniedApps.AllowDrop = True
        Me.lstDeniedApps.CheckBoxes = True
        Me.lstDeniedApps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDeniedApps.Location = New System.Drawing.Point(17, 56)
        Me.lstDeniedApps.Name = "lstDeniedApps"
        Me.lstDeniedApps.Size = New System.Drawing.Size(377, 133)
        Me.lstDeniedApps.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstDeniedApps.TabIndex = 1
        Me.lstDeniedApps.UseCompatibleStateImageBehavior = False
        Me.lstDeniedApps.View = System.Windows.Forms.View.List
        '
        'lblDenied
        '
        Me.lblDenied.AutoSize = True
        Me.lblDenied.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDenied.Location = New System.Drawing.Point(14, 24)
        Me.lblDenied.Name = "lblDenied"
        Me.lblDenied.Size = New System.Drawing.Size(60, 13)
        Me.lblDenied.TabIndex = 0
        Me.lblDenied.Text = "lblDenied"
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Controls.Add(Me.lblTarget)
        Me.pnlCaption.Controls.Add(Me.cboTarget)
        Me.pnlCaption.Location = New System.Drawing.Point(3, 11)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(537, 68)
        Me.pnlCaption.TabIndex = 16
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(23, 9)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(63, 13)
        Me.lblCaption.TabIndex = 17
        Me.lblCaption.Text = "lblCaption"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(146, 24)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(48, 13)
        Me.lblTarget.TabIndex = 16
        Me.lblTarget.Text = "lblTarget"
        '
        'cboTarget
        '
        Me.cboTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget.Location = New System.Drawing.Point(222, 24)
        Me.cboTarget.Name = "cboTarget"
        Me.cboTarget.Size = New System.Drawing.Size(168, 21)
        Me.cboTarget.TabIndex = 15
        '
        'gbAllowed
        '
        Me.gbAllowed.Controls.Add(Me.lstAllowedApps)
        Me.gbAllowed.Controls.Add(Me.lblAllowed)
        Me.gbAllowed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAllowed.Location = New System.Drawing.Point(15, 331)
        Me.gbAllowed.Name = "gbAllowed"
        Me.gbAllowed.Size = New System.Drawing.Size(420, 211)
        Me.gbAllowed.TabIndex = 17
        Me.gbAllowed.TabStop = False
        Me.gbAllowed.Text = "gbAllowed"
        '
        'lstAllowedApps
        '
        Me.lstAllowedApps.AllowDrop = True
        Me.lstAllowedApps.CheckBoxes = True
        Me.lstAllowedApps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAllowedApps.Location = New System.Drawing.Point(17, 56)
        Me.lstAllowedApps.Name = "lstAllowedApps"
        Me.lstAllowedApps.Size = New System.Drawing.Size(377, 133)
        Me.lstAllowedApps.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstAllowedApps.TabIndex = 1
        Me.lstAllowedApps.UseCompatibleStateImageBehavior = False
        Me.lstAllowedApps.View = System.Windows.Forms.View.List
        '
        'lblAllowed
        '
        Me.lblAllowed.AutoSize = True
        Me.lblAllowed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllowed.Location = New System.Drawing.Point(14, 24)
        Me.lblAllowed.Name = "lblAllowed"
        Me.lblAllowed.Size = New System.Drawing.Size(64, 13)
        Me.lblAllowed.TabIndex = 0
        Me.lblAllowed.Text = "lblAllowed"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Location = New System.Drawing.Point(15, 558)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(511, 44)
        Me.pnlBottom.TabIndex = 18
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(18, 17)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "lblStatus"
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'frmBlockApp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(551, 614)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.gbAllowed)
        Me.Controls.Add(Me.pnlCaption)
        Me.Controls.Add(Me.gbDenied)
        Me.Name = "frmBlockApp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBlockApp"
        Me.gbDenied.ResumeLayout(False)
        Me.gbDenied.PerformLayout()
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.gbAllowed.ResumeLayout(False)
        Me.gbAllowed.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbDenied As System.Windows.Forms.GroupBox
    Friend WithEvents lstDeniedApps As System.Windows.Forms.ListView
    Friend WithEvents lblDenied As System.Windows.Forms.Label
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents cboTarget As System.Windows.Forms.ComboBox
    Friend WithEvents gbAllowed As System.Windows.Forms.GroupBox
    Friend WithEvents lstAllowedApps As System.Windows.Forms.ListView
    Friend WithEvents lblAllowed As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
End Class
