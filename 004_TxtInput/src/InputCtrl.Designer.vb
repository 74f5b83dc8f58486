Partial Public Class InputCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                btnApply.Dispose()
                btnCancel.Dispose()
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
    Friend WithEvents txtInputCtrl As System.Windows.Forms.TextBox
    Friend WithEvents ilstButton30_20 As System.Windows.Forms.ImageList
    Friend WithEvents ilstButtonIcons As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(InputCtrl))
        Me.txtInputCtrl = New System.Windows.Forms.TextBox
        Me.ilstButton30_20 = New System.Windows.Forms.ImageList(Me.components)
        Me.ilstButtonIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'txtInputCtrl
        '
        Me.txtInputCtrl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInputCtrl.Location = New System.Drawing.Point(0, 0)
        Me.txtInputCtrl.Name = "txtInputCtrl"
        Me.txtInputCtrl.Size = New System.Drawing.Size(88, 20)
        Me.txtInputCtrl.TabIndex = 17
        Me.txtInputCtrl.Text = "txtInputCtrl"
        '
        'ilstButton30_20
        '
        Me.ilstButton30_20.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ilstButton30_20.ImageSize = New System.Drawing.Size(30, 20)
        Me.ilstButton30_20.ImageStream = CType(resources.GetObject("ilstButton30_20.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstButton30_20.TransparentColor = System.Drawing.Color.Transparent
        '
        'ilstButtonIcons
        '
        Me.ilstButtonIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ilstButtonIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilstButtonIcons.ImageStream = CType(resources.GetObject("ilstButtonIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstButtonIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'InputCtrl
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.txtInputCtrl)
        Me.Name = "InputCtrl"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Size = New System.Drawing.Size(144, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
