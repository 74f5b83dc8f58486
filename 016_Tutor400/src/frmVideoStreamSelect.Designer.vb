<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVideoStreamSelect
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

    Friend WithEvents lblSelectedStreamer As System.Windows.Forms.Label
    Friend WithEvents lblSelectedStreamerCaption As System.Windows.Forms.Label
    Friend WithEvents lblSelectType As System.Windows.Forms.Label
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents chkSaveStream As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSaveStream As System.Windows.Forms.Panel
    Friend WithEvents txtStreamName As System.Windows.Forms.TextBox
    Friend WithEvents lblSaveCaption As System.Windows.Forms.Label
    Friend WithEvents lblSelectedStream As System.Windows.Forms.Label
    Friend WithEvents lblSelectedStreamCaption As System.Windows.Forms.Label
    Friend WithEvents pnlLiveStream As System.Windows.Forms.Panel
    Friend WithEvents lblStreams As System.Windows.Forms.Label
    Friend WithEvents lstStreams As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlFileStream As System.Windows.Forms.Panel
    Friend WithEvents lblWait As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSelectedStreamer = New System.Windows.Forms.Label()
        Me.lblSelectedStreamerCaption = New System.Windows.Forms.Label()
        Me.lblSelectType = New System.Windows.Forms.Label()
        Me.cboSource = New System.Windows.Forms.ComboBox()
        Me.pnlLiveStream = New System.Windows.Forms.Panel()
        Me.chkSaveStream = New System.Windows.Forms.CheckBox()
        Me.pnlSaveStream = New System.Windows.Forms.Panel()
        Me.txtStreamName = New System.Windows.Forms.TextBox()
        Me.lblSaveCaption = New System.Windows.Forms.Label()
        Me.lblSelectedStream = New System.Windows.Forms.Label()
        Me.lblSelectedStreamCaption = New System.Windows.Forms.Label()
        Me.pnlFileStream = New System.Windows.Forms.Panel()
        Me.lblStreams = New System.Windows.Forms.Label()
        Me.lstStreams = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblWait = New System.Windows.Forms.Label()
        Me.pnlLiveStream.SuspendLayout()
        Me.pnlSaveStream.SuspendLayout()
        Me.pnlFileStream.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSelectedStreamer
        '
        Me.lblSelectedStreamer.AutoSize = True
        Me.lblSelectedStreamer.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectedStreamer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedStreamer.Location = New System.Drawing.Point(192, 504)
        Me.lblSelectedStreamer.Name = "lblSelectedStreamer"
        Me.lblSelectedStreamer.Size = New System.Drawing.Size(101, 13)
        Me.lblSelectedStreamer.TabIndex = 13
        Me.lblSelectedStreamer.Text = "lblSelectedStreamer"
        '
        'lblSelectedStreamerCaption
        '
        Me.lblSelectedStreamerCaption.AutoSize = True
        Me.lblSelectedStreamerCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectedStreamerCaption.Location = New System.Drawing.Point(40, 504)
        Me.lblSelectedStreamerCaption.Name = "lblSelectedStreamerCaption"
        Me.lblSelectedStreamerCaption.Size = New System.Drawing.Size(137, 13)
        Me.lblSelectedStreamerCaption.TabIndex = 12
        Me.lblSelectedStreamerCaption.Text = "lblSelectedStreamerCaption"
        '
        'lblSelectType
        '
        Me.lblSelectType.AutoSize = True
        Me.lblSelectType.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectType.Location = New System.Drawing.Point(40, 16)
        Me.lblSelectType.Name = "lblSelectType"
        Me.lblSelectType.Size = New System.Drawing.Size(71, 13)
        Me.lblSelectType.TabIndex = 16
        Me.lblSelectType.Text = "lblSelectType"
        '
        'cboSource
        '
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.Location = New System.Drawing.Point(40, 32)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(242, 21)
        Me.cboSource.TabIndex = 17
        '
        'pnlLiveStream
        '
        Me.pnlLiveStream.Controls.Add(Me.chkSaveStream)
        Me.pnlLiveStream.Controls.Add(Me.pnlSaveStream)
        Me.pnlLiveStream.Controls.Add(Me.lblSelectedStream)
        Me.pnlLiveStream.Controls.Add(Me.lblSelectedStreamCaption)
        Me.pnlLiveStream.Location = New System.Drawing.Point(40, 72)
        Me.pnlLiveStream.Name = "pnlLiveStream"
        Me.pnlLiveStream.Size = New System.Drawing.Size(304, 168)
        Me.pnlLiveStream.TabIndex = 19
        Me.pnlLiveStream.Visible = False
        '
        'chkSaveStream
        '
        Me.chkSaveStream.Location = New System.Drawing.Point(8, 60)
        Me.chkSaveStream.Name = "chkSaveStream"
        Me.chkSaveStream.Size = New System.Drawing.Size(280, 16)
        Me.chkSaveStream.TabIndex = 20
        Me.chkSaveStream.Text = "chkSaveStream"
        Me.chkSaveStream.Visible = False
        '
        'pnlSaveStream
        '
        Me.pnlSaveStream.Controls.Add(Me.txtStreamName)
        Me.pnlSaveStream.Controls.Add(Me.lblSaveCaption)
        Me.pnlSaveStream.Location = New System.Drawing.Point(8, 84)
        Me.pnlSaveStream.Name = "pnlSaveStream"
        Me.pnlSaveStream.Size = New System.Drawing.Size(288, 56)
        Me.pnlSaveStream.TabIndex = 19
        Me.pnlSaveStream.Visible = False
        '
        'txtStreamName
        '
        Me.txtStreamName.Location = New System.Drawing.Point(0, 24)
        Me.txtStreamName.Name = "txtStreamName"
        Me.txtStreamName.Size = New System.Drawing.Size(208, 20)
        Me.txtStreamName.TabIndex = 14
        '
        'lblSaveCaption
        '
        Me.lblSaveCaption.AutoSize = True
        Me.lblSaveCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveCaption.Location = New System.Drawing.Point(0, 8)
        Me.lblSaveCaption.Name = "lblSaveCaption"
        Me.lblSaveCaption.Size = New System.Drawing.Size(78, 13)
        Me.lblSaveCaption.TabIndex = 13
        Me.lblSaveCaption.Text = "lblSaveCaption"
        '
        'lblSelectedStream
        '
        Me.lblSelectedStream.AutoSize = True
        Me.lblSelectedStream.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectedStream.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedStream.Location = New System.Drawing.Point(8, 32)
        Me.lblSelectedStream.Name = "lblSelectedStream"
        Me.lblSelectedStream.Size = New System.Drawing.Size(109, 13)
        Me.lblSelectedStream.TabIndex = 18
        Me.lblSelectedStream.Text = "lblSelectedStream"
        '
        'lblSelectedStreamCaption
        '
        Me.lblSelectedStreamCaption.AutoSize = True
        Me.lblSelectedStreamCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectedStreamCaption.Location = New System.Drawing.Point(8, 8)
        Me.lblSelectedStreamCaption.Name = "lblSelectedStreamCaption"
        Me.lblSelectedStreamCaption.Size = New System.Drawing.Size(128, 13)
        Me.lblSelectedStreamCaption.TabIndex = 17
        Me.lblSelectedStreamCaption.Text = "lblSelectedStreamCaption"
        '
        'pnlFileStream
        '
        Me.pnlFileStream.Controls.Add(Me.lblStreams)
        Me.pnlFileStream.Controls.Add(Me.lstStreams)
        Me.pnlFileStream.Location = New System.Drawing.Point(40, 256)
        Me.pnlFileStream.Name = "pnlFileStream"
        Me.pnlFileStream.Size = New System.Drawing.Size(352, 192)
        Me.pnlFileStream.TabIndex = 20
        Me.pnlFileStream.Visible = False
        '
        'lblStreams
        '
        Me.lblStreams.AutoSize = True
        Me.lblStreams.BackColor = System.Drawing.Color.Transparent
        Me.lblStreams.Location = New System.Drawing.Point(8, 0)
        Me.lblStreams.Name = "lblStreams"
        Me.lblStreams.Size = New System.Drawing.Size(55, 13)
        Me.lblStreams.TabIndex = 15
        Me.lblStreams.Text = "lblStreams"
        '
        'lstStreams
        '
        Me.lstStreams.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstStreams.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstStreams.FullRowSelect = True
        Me.lstStreams.Location = New System.Drawing.Point(0, 24)
        Me.lstStreams.MultiSelect = False
        Me.lstStreams.Name = "lstStreams"
        Me.lstStreams.Size = New System.Drawing.Size(304, 152)
        Me.lstStreams.TabIndex = 14
        Me.lstStreams.UseCompatibleStateImageBehavior = False
        Me.lstStreams.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 180
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 100
        '
        'lblWait
        '
        Me.lblWait.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.Color.White
        Me.lblWait.Location = New System.Drawing.Point(432, 120)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(360, 104)
        Me.lblWait.TabIndex = 21
        Me.lblWait.Text = "lblWait"
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmVideoStreamSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(866, 680)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.pnlFileStream)
        Me.Controls.Add(Me.pnlLiveStream)
        Me.Controls.Add(Me.cboSource)
        Me.Controls.Add(Me.lblSelectType)
        Me.Controls.Add(Me.lblSelectedStreamerCaption)
        Me.Controls.Add(Me.lblSelectedStreamer)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVideoStreamSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmVideoStreamSelect"
        Me.pnlLiveStream.ResumeLayout(False)
        Me.pnlLiveStream.PerformLayout()
        Me.pnlSaveStream.ResumeLayout(False)
        Me.pnlSaveStream.PerformLayout()
        Me.pnlFileStream.ResumeLayout(False)
        Me.pnlFileStream.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
