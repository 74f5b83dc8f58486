<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutomonitorView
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
        Me.RemoteView = New ScreenTransfer.ScreenView()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.chkAutoscan = New System.Windows.Forms.CheckBox()
        Me.lblStudent = New System.Windows.Forms.Label()
        Me.tmrAutoscan = New System.Windows.Forms.Timer(Me.components)
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'RemoteView
        '
        Me.RemoteView.BackColor = System.Drawing.Color.Black
        Me.RemoteView.CaptureInputs = False
        Me.RemoteView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RemoteView.Location = New System.Drawing.Point(0, 32)
        Me.RemoteView.Name = "RemoteView"
        Me.RemoteView.Size = New System.Drawing.Size(640, 448)
        Me.RemoteView.TabIndex = 1
        Me.RemoteView.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnPrevious)
        Me.pnlTop.Controls.Add(Me.btnNext)
        Me.pnlTop.Controls.Add(Me.chkAutoscan)
        Me.pnlTop.Controls.Add(Me.lblStudent)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(640, 32)
        Me.pnlTop.TabIndex = 0
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(4, 4)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(32, 24)
        Me.btnPrevious.TabIndex = 0
        Me.btnPrevious.Text = "<"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(40, 4)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(32, 24)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = ">"
        '
        'chkAutoscan
        '
        Me.chkAutoscan.Location = New System.Drawing.Point(80, 6)
        Me.chkAutoscan.Name = "chkAutoscan"
        Me.chkAutoscan.Size = New System.Drawing.Size(130, 20)
        Me.chkAutoscan.TabIndex = 2
        Me.chkAutoscan.Text = "chkAutoscan"
        '
        'lblStudent
        '
        Me.lblStudent.Location = New System.Drawing.Point(216, 8)
        Me.lblStudent.Name = "lblStudent"
        Me.lblStudent.Size = New System.Drawing.Size(420, 18)
        Me.lblStudent.TabIndex = 3
        '
        'frmAutomonitorView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.RemoteView)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "frmAutomonitorView"
        Me.Text = "frmAutomonitorView"
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RemoteView As ScreenTransfer.ScreenView
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents chkAutoscan As System.Windows.Forms.CheckBox
    Friend WithEvents lblStudent As System.Windows.Forms.Label
    Friend WithEvents tmrAutoscan As System.Windows.Forms.Timer

End Class
