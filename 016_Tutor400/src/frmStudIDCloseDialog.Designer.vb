<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStudIDCloseDialog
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

    Friend WithEvents pnlClose As System.Windows.Forms.Panel
    Friend WithEvents lblCloseText As System.Windows.Forms.Label
    Friend WithEvents rbAskFromAll As System.Windows.Forms.RadioButton
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents rbAskFromMissing As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlClose = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.rbAskFromMissing = New System.Windows.Forms.RadioButton()
        Me.rbAskFromAll = New System.Windows.Forms.RadioButton()
        Me.lblCloseText = New System.Windows.Forms.Label()
        Me.pnlClose.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlClose
        '
        Me.pnlClose.Controls.Add(Me.lblInfo)
        Me.pnlClose.Controls.Add(Me.picIcon)
        Me.pnlClose.Controls.Add(Me.rbAskFromMissing)
        Me.pnlClose.Controls.Add(Me.rbAskFromAll)
        Me.pnlClose.Controls.Add(Me.lblCloseText)
        Me.pnlClose.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClose.Location = New System.Drawing.Point(0, 0)
        Me.pnlClose.Name = "pnlClose"
        Me.pnlClose.Size = New System.Drawing.Size(408, 152)
        Me.pnlClose.TabIndex = 16
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(88, 49)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(297, 31)
        Me.lblInfo.TabIndex = 21
        Me.lblInfo.Text = "lblInfo"
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(12, 16)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(48, 34)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabIndex = 20
        Me.picIcon.TabStop = False
        '
        'rbAskFromMissing
        '
        Me.rbAskFromMissing.Location = New System.Drawing.Point(88, 125)
        Me.rbAskFromMissing.Name = "rbAskFromMissing"
        Me.rbAskFromMissing.Size = New System.Drawing.Size(308, 24)
        Me.rbAskFromMissing.TabIndex = 19
        Me.rbAskFromMissing.Text = "rbAskFromMissing"
        '
        'rbAskFromAll
        '
        Me.rbAskFromAll.Location = New System.Drawing.Point(88, 95)
        Me.rbAskFromAll.Name = "rbAskFromAll"
        Me.rbAskFromAll.Size = New System.Drawing.Size(309, 24)
        Me.rbAskFromAll.TabIndex = 18
        Me.rbAskFromAll.Text = "rbAskFromAll"
        '
        'lblCloseText
        '
        Me.lblCloseText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCloseText.ForeColor = System.Drawing.Color.Black
        Me.lblCloseText.Location = New System.Drawing.Point(85, 16)
        Me.lblCloseText.Name = "lblCloseText"
        Me.lblCloseText.Size = New System.Drawing.Size(299, 36)
        Me.lblCloseText.TabIndex = 16
        Me.lblCloseText.Text = "lblCloseText"
        Me.lblCloseText.Visible = False
        '
        'frmStudIDCloseDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(408, 206)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStudIDCloseDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmStudIDCloseDialog"
        Me.pnlClose.ResumeLayout(False)
        Me.pnlClose.PerformLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
