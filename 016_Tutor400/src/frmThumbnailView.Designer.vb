<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThumbnailView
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
        Me.flpThumbnails = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'flpThumbnails
        '
        Me.flpThumbnails.AutoScroll = True
        Me.flpThumbnails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpThumbnails.Location = New System.Drawing.Point(0, 0)
        Me.flpThumbnails.Name = "flpThumbnails"
        Me.flpThumbnails.Size = New System.Drawing.Size(700, 400)
        Me.flpThumbnails.TabIndex = 0
        '
        'frmThumbnailView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(700, 400)
        Me.Controls.Add(Me.flpThumbnails)
        Me.Name = "frmThumbnailView"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmThumbnailView"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flpThumbnails As System.Windows.Forms.FlowLayoutPanel

End Class
