<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileCollect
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
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.lblCollectPath = New System.Windows.Forms.Label()
        Me.txtCollectPath = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lstStudents = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colStatus = New System.Windows.Forms.ColumnHeader()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnCollect = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(12, 9)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(400, 18)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "lblCaption"
        '
        'lblCollectPath
        '
        Me.lblCollectPath.Location = New System.Drawing.Point(12, 34)
        Me.lblCollectPath.Name = "lblCollectPath"
        Me.lblCollectPath.Size = New System.Drawing.Size(400, 16)
        Me.lblCollectPath.TabIndex = 1
        Me.lblCollectPath.Text = "lblCollectPath"
        '
        'txtCollectPath
        '
        Me.txtCollectPath.Location = New System.Drawing.Point(12, 53)
        Me.txtCollectPath.Name = "txtCollectPath"
        Me.txtCollectPath.Size = New System.Drawing.Size(310, 20)
        Me.txtCollectPath.TabIndex = 2
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(328, 51)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(84, 24)
        Me.btnBrowse.TabIndex = 3
        Me.btnBrowse.Text = "btnBrowse"
        '
        'lstStudents
        '
        Me.lstStudents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colStatus})
        Me.lstStudents.FullRowSelect = True
        Me.lstStudents.Location = New System.Drawing.Point(12, 82)
        Me.lstStudents.Name = "lstStudents"
        Me.lstStudents.Size = New System.Drawing.Size(400, 170)
        Me.lstStudents.TabIndex = 4
        Me.lstStudents.UseCompatibleStateImageBehavior = False
        Me.lstStudents.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 200
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 180
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 258)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(400, 16)
        Me.lblStatus.TabIndex = 5
        '
        'btnCollect
        '
        Me.btnCollect.Location = New System.Drawing.Point(226, 280)
        Me.btnCollect.Name = "btnCollect"
        Me.btnCollect.Size = New System.Drawing.Size(90, 24)
        Me.btnCollect.TabIndex = 6
        Me.btnCollect.Text = "btnCollect"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(322, 280)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 24)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "btnClose"
        '
        'frmFileCollect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(424, 314)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.lblCollectPath)
        Me.Controls.Add(Me.txtCollectPath)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.lstStudents)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnCollect)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileCollect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmFileCollect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents lblCollectPath As System.Windows.Forms.Label
    Friend WithEvents txtCollectPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lstStudents As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnCollect As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

End Class
