<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductSelection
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblInfoText = New System.Windows.Forms.Label()
        Me.rb500 = New System.Windows.Forms.RadioButton()
        Me.rb700 = New System.Windows.Forms.RadioButton()
        Me.rb1200 = New System.Windows.Forms.RadioButton()
        Me.rbPrimary = New System.Windows.Forms.RadioButton()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnOpenManager = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Controls.Add(Me.picIcon)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Size = New System.Drawing.Size(448, 52)
        Me.pnlTop.TabIndex = 0
        Me.pnlTop.Name = "pnlTop"
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(10, 10)
        Me.picIcon.Size = New System.Drawing.Size(48, 34)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabStop = False
        Me.picIcon.Name = "picIcon"
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(66, 12)
        Me.lblTitle.Size = New System.Drawing.Size(370, 30)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "Title"
        Me.lblTitle.Name = "lblTitle"
        '
        'lblInfoText
        '
        Me.lblInfoText.Location = New System.Drawing.Point(66, 60)
        Me.lblInfoText.Size = New System.Drawing.Size(370, 44)
        Me.lblInfoText.TabIndex = 2
        Me.lblInfoText.Text = "lblInfoText"
        Me.lblInfoText.Name = "lblInfoText"
        '
        'rb500
        '
        Me.rb500.Location = New System.Drawing.Point(66, 108)
        Me.rb500.Size = New System.Drawing.Size(370, 20)
        Me.rb500.TabIndex = 3
        Me.rb500.Text = "rb500"
        Me.rb500.Name = "rb500"
        '
        'rb700
        '
        Me.rb700.Location = New System.Drawing.Point(66, 130)
        Me.rb700.Size = New System.Drawing.Size(370, 20)
        Me.rb700.TabIndex = 4
        Me.rb700.Text = "rb700"
        Me.rb700.Name = "rb700"
        '
        'rb1200
        '
        Me.rb1200.Location = New System.Drawing.Point(66, 152)
        Me.rb1200.Size = New System.Drawing.Size(370, 20)
        Me.rb1200.TabIndex = 5
        Me.rb1200.Text = "rb1200"
        Me.rb1200.Name = "rb1200"
        '
        'rbPrimary
        '
        Me.rbPrimary.Location = New System.Drawing.Point(66, 174)
        Me.rbPrimary.Size = New System.Drawing.Size(370, 20)
        Me.rbPrimary.TabIndex = 6
        Me.rbPrimary.Text = "rbPrimary"
        Me.rbPrimary.Name = "rbPrimary"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOpenManager)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 206)
        Me.pnlBottom.Size = New System.Drawing.Size(448, 40)
        Me.pnlBottom.TabIndex = 7
        Me.pnlBottom.Name = "pnlBottom"
        '
        'btnOpenManager
        '
        Me.btnOpenManager.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnOpenManager.Location = New System.Drawing.Point(12, 11)
        Me.btnOpenManager.Size = New System.Drawing.Size(152, 24)
        Me.btnOpenManager.TabIndex = 2
        Me.btnOpenManager.Text = "btnOpenManager"
        Me.btnOpenManager.UseVisualStyleBackColor = False
        Me.btnOpenManager.Name = "btnOpenManager"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnOK.Location = New System.Drawing.Point(250, 11)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = False
        Me.btnOK.Name = "btnOK"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Location = New System.Drawing.Point(346, 11)
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Name = "btnCancel"
        '
        'frmProductSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(448, 246)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmProductSelection"
        Me.Controls.Add(Me.lblInfoText)
        Me.Controls.Add(Me.rb500)
        Me.Controls.Add(Me.rb700)
        Me.Controls.Add(Me.rb1200)
        Me.Controls.Add(Me.rbPrimary)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "frmProductSelection"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblInfoText As System.Windows.Forms.Label
    Friend WithEvents rb500 As System.Windows.Forms.RadioButton
    Friend WithEvents rb700 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1200 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrimary As System.Windows.Forms.RadioButton
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOpenManager As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
