<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHomeWorkView
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblTarget = New System.Windows.Forms.Label
        Me.cboReceiver = New System.Windows.Forms.ComboBox
        Me.lblCaption = New System.Windows.Forms.Label
        Me.gbHandOut = New System.Windows.Forms.GroupBox
        Me.chkShowPath = New System.Windows.Forms.CheckBox
        Me.lstFiles = New System.Windows.Forms.ListView
        Me.gbHomeWork = New System.Windows.Forms.GroupBox
        Me.chkViewReturnStatus = New System.Windows.Forms.CheckBox
        Me.lnkOpenFolder = New System.Windows.Forms.LinkLabel
        Me.chkOpenFolder = New System.Windows.Forms.CheckBox
        Me.lblHomeWorkCaption = New System.Windows.Forms.Label
        Me.txtCollectionPath = New System.Windows.Forms.TextBox
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cmnuFileOp = New System.Windows.Forms.ContextMenu
        Me.mnuAdd = New System.Windows.Forms.MenuItem
        Me.mnuRemove = New System.Windows.Forms.MenuItem
        Me.mnuPreview = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuCopyToClipboard = New System.Windows.Forms.MenuItem
        Me.mnuPasteFromClipboard = New System.Windows.Forms.MenuItem
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlFileReturn = New System.Windows.Forms.Panel
        Me.lblFileReturnCaption = New System.Windows.Forms.Label
        Me.lstFileReturn = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.gbHandOut.SuspendLayout()
        Me.gbHomeWork.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlFileReturn.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(4, 36)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(48, 13)
        Me.lblTarget.TabIndex = 9
        Me.lblTarget.Text = "lblTarget"
        '
        'cboReceiver
        '
        Me.cboReceiver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReceiver.Location = New System.Drawing.Point(96, 48)
        Me.cboReceiver.Name = "cboReceiver"
        Me.cboReceiver.Size = New System.Drawing.Size(168, 21)
        Me.cboReceiver.TabIndex = 0
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(4, 12)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(63, 13)
        Me.lblCaption.TabIndex = 11
        Me.lblCaption.Text = "lblCaption"
        '
        'gbHandOut
        '
        Me.gbHandOut.Controls.Add(Me.chkShowPath)
        Me.gbHandOut.Controls.Add(Me.lstFiles)
        Me.gbHandOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbHandOut.Location = New System.Drawing.Point(16, 80)
        Me.gbHandOut.Name = "gbHandOut"
        Me.gbHandOut.Size = New System.Drawing.Size(680, 256)
        Me.gbHandOut.TabIndex = 12
        Me.gbHandOut.TabStop = False
        Me.gbHandOut.Text = "gbHandOut"
        '
        'chkShowPath
        '
        Me.chkShowPath.Checked = True
        Me.chkShowPath.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowPath.Location = New System.Drawing.Point(288, 24)
        Me.chkShowPath.Name = "chkShowPath"
        Me.chkShowPath.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkShowPath.Size = New System.Drawing.Size(232, 16)
        Me.chkShowPath.TabIndex = 1
        Me.chkShowPath.TabStop = False
        Me.chkShowPath.Text = "chkShowPath"
        '
        'lstFiles
        '
        Me.lstFiles.Location = New System.Drawing.Point(16, 48)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(552, 184)
        Me.lstFiles.TabIndex = 1
        Me.lstFiles.UseCompatibleStateImageBehavior = False
        '
        'gbHomeWork
        '
        Me.gbHomeWork.Controls.Add(Me.chkViewReturnStatus)
        Me.gbHomeWork.Controls.Add(Me.lnkOpenFolder)
        Me.gbHomeWork.Controls.Add(Me.chkOpenFolder)
        Me.gbHomeWork.Controls.Add(Me.lblHomeWorkCaption)
        Me.gbHomeWork.Controls.Add(Me.txtCollectionPath)
        Me.gbHomeWork.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbHomeWork.Location = New System.Drawing.Point(16, 356)
        Me.gbHomeWork.Name = "gbHomeWork"
        Me.gbHomeWork.Size = New System.Drawing.Size(680, 204)
        Me.gbHomeWork.TabIndex = 13
        Me.gbHomeWork.TabStop = False
        Me.gbHomeWork.Text = "gbHomeWork"
        '
        'chkViewReturnStatus
        '
        Me.chkViewReturnStatus.AutoSize = True
        Me.chkViewReturnStatus.Checked = True
        Me.chkViewReturnStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkViewReturnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkViewReturnStatus.Location = New System.Drawing.Point(160, 158)
        Me.chkViewReturnStatus.Name = "chkViewReturnStatus"
        Me.chkViewReturnStatus.Size = New System.Drawing.Size(129, 17)
        Me.chkViewReturnStatus.TabIndex = 18
        Me.chkViewReturnStatus.Text = "chkViewReturnStatus"
        Me.chkViewReturnStatus.UseVisualStyleBackColor = True
        '
        'lnkOpenFolder
        '
        Me.lnkOpenFolder.AutoSize = True
        Me.lnkOpenFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkOpenFolder.Location = New System.Drawing.Point(160, 104)
        Me.lnkOpenFolder.Name = "lnkOpenFolder"
        Me.lnkOpenFolder.Size = New System.Drawing.Size(76, 13)
        Me.lnkOpenFolder.TabIndex = 17
        Me.lnkOpenFolder.TabStop = True
        Me.lnkOpenFolder.Text = "lnkOpenFolder"
        '
        'chkOpenFolder
        '
        Me.chkOpenFolder.Checked = True
        Me.chkOpenFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOpenFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOpenFolder.Location = New System.Drawing.Point(160, 132)
        Me.chkOpenFolder.Name = "chkOpenFolder"
        Me.chkOpenFolder.Size = New System.Drawing.Size(424, 16)
        Me.chkOpenFolder.TabIndex = 7
        Me.chkOpenFolder.Text = "chkOpenFolder"
        '
        'lblHomeWorkCaption
        '
        Me.lblHomeWorkCaption.AutoSize = True
        Me.lblHomeWorkCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHomeWorkCaption.Location = New System.Drawing.Point(24, 40)
        Me.lblHomeWorkCaption.Name = "lblHomeWorkCaption"
        Me.lblHomeWorkCaption.Size = New System.Drawing.Size(107, 13)
        Me.lblHomeWorkCaption.TabIndex = 8
        Me.lblHomeWorkCaption.Text = "lblHomeWorkCaption"
        '
        'txtCollectionPath
        '
        Me.txtCollectionPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCollectionPath.Location = New System.Drawing.Point(24, 72)
        Me.txtCollectionPath.Name = "txtCollectionPath"
        Me.txtCollectionPath.Size = New System.Drawing.Size(456, 20)
        Me.txtCollectionPath.TabIndex = 2
        Me.txtCollectionPath.Text = "txtCollectionPath"
        Me.txtCollectionPath.WordWrap = False
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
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
        '
        'cmnuFileOp
        '
        Me.cmnuFileOp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAdd, Me.mnuRemove, Me.mnuPreview, Me.MenuItem1, Me.mnuCopyToClipboard, Me.mnuPasteFromClipboard})
        '
        'mnuAdd
        '
        Me.mnuAdd.Enabled = False
        Me.mnuAdd.Index = 0
        Me.mnuAdd.Text = "Add"
        '
        'mnuRemove
        '
        Me.mnuRemove.Index = 1
        Me.mnuRemove.Text = "Remove"
        '
        'mnuPreview
        '
        Me.mnuPreview.Index = 2
        Me.mnuPreview.Text = "Preview"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.Text = "-"
        '
        'mnuCopyToClipboard
        '
        Me.mnuCopyToClipboard.Enabled = False
        Me.mnuCopyToClipboard.Index = 4
        Me.mnuCopyToClipboard.Text = "Copy"
        '
        'mnuPasteFromClipboard
        '
        Me.mnuPasteFromClipboard.Index = 5
        Me.mnuPasteFromClipboard.Text = "Paste"
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Controls.Add(Me.lblTarget)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 12)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(687, 62)
        Me.pnlCaption.TabIndex = 15
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Location = New System.Drawing.Point(29, 566)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(657, 34)
        Me.pnlBottom.TabIndex = 16
        '
        'pnlFileReturn
        '
        Me.pnlFileReturn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFileReturn.Controls.Add(Me.lblFileReturnCaption)
        Me.pnlFileReturn.Controls.Add(Me.lstFileReturn)
        Me.pnlFileReturn.Location = New System.Drawing.Point(385, 164)
        Me.pnlFileReturn.Name = "pnlFileReturn"
        Me.pnlFileReturn.Size = New System.Drawing.Size(328, 443)
        Me.pnlFileReturn.TabIndex = 17
        Me.pnlFileReturn.Visible = False
        '
        'lblFileReturnCaption
        '
        Me.lblFileReturnCaption.AutoSize = True
        Me.lblFileReturnCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileReturnCaption.Location = New System.Drawing.Point(13, 14)
        Me.lblFileReturnCaption.Name = "lblFileReturnCaption"
        Me.lblFileReturnCaption.Size = New System.Drawing.Size(121, 13)
        Me.lblFileReturnCaption.TabIndex = 12
        Me.lblFileReturnCaption.Text = "lblFileReturnCaption"
        '
        'lstFileReturn
        '
        Me.lstFileReturn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFileReturn.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstFileReturn.FullRowSelect = True
        Me.lstFileReturn.Location = New System.Drawing.Point(16, 40)
        Me.lstFileReturn.Name = "lstFileReturn"
        Me.lstFileReturn.Size = New System.Drawing.Size(294, 392)
        Me.lstFileReturn.TabIndex = 0
        Me.lstFileReturn.UseCompatibleStateImageBehavior = False
        Me.lstFileReturn.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Status"
        Me.ColumnHeader2.Width = 120
        '
        'frmHomeWorkView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(720, 646)
        Me.Controls.Add(Me.pnlFileReturn)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.gbHomeWork)
        Me.Controls.Add(Me.gbHandOut)
        Me.Controls.Add(Me.cboReceiver)
        Me.Controls.Add(Me.pnlCaption)
        Me.Name = "frmHomeWorkView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmHomeWorkView"
        Me.gbHandOut.ResumeLayout(False)
        Me.gbHomeWork.ResumeLayout(False)
        Me.gbHomeWork.PerformLayout()
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.pnlFileReturn.ResumeLayout(False)
        Me.pnlFileReturn.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'Required by the Windows Form Designer
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents cboReceiver As System.Windows.Forms.ComboBox
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents gbHandOut As System.Windows.Forms.GroupBox
    Friend WithEvents lstFiles As System.Windows.Forms.ListView
    Friend WithEvents gbHomeWork As System.Windows.Forms.GroupBox
    Friend WithEvents txtCollectionPath As System.Windows.Forms.TextBox
    Friend WithEvents lblHomeWorkCaption As System.Windows.Forms.Label
    Friend WithEvents chkOpenFolder As System.Windows.Forms.CheckBox
    Friend WithEvents lnkOpenFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkShowPath As System.Windows.Forms.CheckBox
    Friend WithEvents cmnuFileOp As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyToClipboard As System.Windows.Forms.MenuItem
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlFileReturn As System.Windows.Forms.Panel
    Friend WithEvents lblFileReturnCaption As System.Windows.Forms.Label
    Friend WithEvents lstFileReturn As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkViewReturnStatus As System.Windows.Forms.CheckBox
    Friend WithEvents mnuPasteFromClipboard As MenuItem
#End Region
End Class
