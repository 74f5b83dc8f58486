<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpenClassFile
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

    Friend WithEvents lstClasses As System.Windows.Forms.ListView
    Friend WithEvents lblSelectClass As System.Windows.Forms.Label
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lblFileNameCaption As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblPathCaption As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents lblTutorNameCaption As System.Windows.Forms.Label
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lblTutorName As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpenClassFile))
        Me.lblSelectClass = New System.Windows.Forms.Label()
        Me.lstClasses = New System.Windows.Forms.ListView()
        Me.lblPathCaption = New System.Windows.Forms.Label()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.lblFileNameCaption = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.lblTutorNameCaption = New System.Windows.Forms.Label()
        Me.lblTutorName = New System.Windows.Forms.Label()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSelectClass
        '
        Me.lblSelectClass.AutoSize = True
        Me.lblSelectClass.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectClass.Location = New System.Drawing.Point(14, 76)
        Me.lblSelectClass.Name = "lblSelectClass"
        Me.lblSelectClass.Size = New System.Drawing.Size(86, 13)
        Me.lblSelectClass.TabIndex = 9
        Me.lblSelectClass.Text = "lblSelectClass"
        '
        'lstClasses
        '
        Me.lstClasses.AutoArrange = False
        Me.lstClasses.FullRowSelect = True
        Me.lstClasses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstClasses.HideSelection = False
        Me.lstClasses.Location = New System.Drawing.Point(12, 96)
        Me.lstClasses.MultiSelect = False
        Me.lstClasses.Name = "lstClasses"
        Me.lstClasses.Size = New System.Drawing.Size(298, 198)
        Me.lstClasses.TabIndex = 7
        Me.lstClasses.UseCompatibleStateImageBehavior = False
        Me.lstClasses.View = System.Windows.Forms.View.Details
        '
        'lblPathCaption
        '
        Me.lblPathCaption.AutoSize = True
        Me.lblPathCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblPathCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPathCaption.Location = New System.Drawing.Point(16, 388)
        Me.lblPathCaption.Name = "lblPathCaption"
        Me.lblPathCaption.Size = New System.Drawing.Size(89, 13)
        Me.lblPathCaption.TabIndex = 14
        Me.lblPathCaption.Text = "lblPathCaption"
        Me.lblPathCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSelect
        '
        Me.lblSelect.BackColor = System.Drawing.Color.Transparent
        Me.lblSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelect.Location = New System.Drawing.Point(10, 16)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(304, 42)
        Me.lblSelect.TabIndex = 17
        Me.lblSelect.Text = "lblSelect"
        '
        'lblFileNameCaption
        '
        Me.lblFileNameCaption.AutoSize = True
        Me.lblFileNameCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblFileNameCaption.Location = New System.Drawing.Point(18, 306)
        Me.lblFileNameCaption.Name = "lblFileNameCaption"
        Me.lblFileNameCaption.Size = New System.Drawing.Size(97, 13)
        Me.lblFileNameCaption.TabIndex = 18
        Me.lblFileNameCaption.Text = "lblFileNameCaption"
        Me.lblFileNameCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFileName
        '
        Me.lblFileName.BackColor = System.Drawing.Color.Transparent
        Me.lblFileName.Location = New System.Drawing.Point(138, 308)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(61, 13)
        Me.lblFileName.TabIndex = 19
        Me.lblFileName.Text = "lblFileName"
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPath
        '
        Me.lblPath.BackColor = System.Drawing.Color.Transparent
        Me.lblPath.Location = New System.Drawing.Point(18, 404)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(290, 30)
        Me.lblPath.TabIndex = 20
        Me.lblPath.Text = "lblPath"
        '
        'lblTutorNameCaption
        '
        Me.lblTutorNameCaption.AutoSize = True
        Me.lblTutorNameCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorNameCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorNameCaption.Location = New System.Drawing.Point(18, 344)
        Me.lblTutorNameCaption.Name = "lblTutorNameCaption"
        Me.lblTutorNameCaption.Size = New System.Drawing.Size(125, 13)
        Me.lblTutorNameCaption.TabIndex = 21
        Me.lblTutorNameCaption.Text = "lblTutorNameCaption"
        Me.lblTutorNameCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTutorName
        '
        Me.lblTutorName.AutoSize = True
        Me.lblTutorName.BackColor = System.Drawing.Color.Transparent
        Me.lblTutorName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTutorName.Location = New System.Drawing.Point(20, 362)
        Me.lblTutorName.Name = "lblTutorName"
        Me.lblTutorName.Size = New System.Drawing.Size(70, 13)
        Me.lblTutorName.TabIndex = 22
        Me.lblTutorName.Text = "lblTutorName"
        Me.lblTutorName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(2, 229)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(336, 28)
        Me.pnlCaption.TabIndex = 43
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
        Me.pnlBottom.Location = New System.Drawing.Point(12, 437)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(320, 37)
        Me.pnlBottom.TabIndex = 44
        '
        'frmOpenClassFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(344, 490)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlCaption)
        Me.Controls.Add(Me.lblTutorName)
        Me.Controls.Add(Me.lblTutorNameCaption)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.lblFileNameCaption)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.lblPathCaption)
        Me.Controls.Add(Me.lblSelectClass)
        Me.Controls.Add(Me.lstClasses)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenClassFile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmOpenClassFile"
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
