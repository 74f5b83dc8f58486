<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseTerms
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
    Me.txtTerms = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'txtTerms
    '
    Me.txtTerms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.txtTerms.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.txtTerms.Location = New System.Drawing.Point(12, 12)
    Me.txtTerms.Multiline = True
    Me.txtTerms.Name = "txtTerms"
    Me.txtTerms.ReadOnly = True
    Me.txtTerms.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.txtTerms.Size = New System.Drawing.Size(459, 332)
    Me.txtTerms.TabIndex = 0
    '
    'frmLicenseTerms
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(483, 403)
    Me.Controls.Add(Me.txtTerms)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmLicenseTerms"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Customer License Terms"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Public WithEvents txtTerms As System.Windows.Forms.TextBox
End Class
