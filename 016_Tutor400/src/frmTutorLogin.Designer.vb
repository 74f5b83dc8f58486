Partial Class frmTutorLogin
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub
   Friend WithEvents lblRegTutors As System.Windows.Forms.Label
   Friend WithEvents lstTutors As System.Windows.Forms.ListView
   Friend WithEvents lblClasses As System.Windows.Forms.Label
   Friend WithEvents lstClasses As System.Windows.Forms.ListView
   Friend WithEvents lblSelect As System.Windows.Forms.Label
   Friend WithEvents lblTutorNameCaption As System.Windows.Forms.Label
   Friend WithEvents lblTutorName As System.Windows.Forms.Label
   Friend WithEvents lblClassNameCaption As System.Windows.Forms.Label
   Friend WithEvents lblClassName As System.Windows.Forms.Label
   Friend WithEvents lblWait As System.Windows.Forms.Label

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTutorLogin))
      Me.lblRegTutors = New System.Windows.Forms.Label()
      Me.lstTutors = New System.Windows.Forms.ListView()
      Me.lblClasses = New System.Windows.Forms.Label()
      Me.lstClasses = New System.Windows.Forms.ListView()
      Me.lblSelect = New System.Windows.Forms.Label()
      Me.lblTutorNameCaption = New System.Windows.Forms.Label()
      Me.lblTutorName = New System.Windows.Forms.Label()
      Me.lblClassNameCaption = New System.Windows.Forms.Label()
      Me.lblClassName = New System.Windows.Forms.Label()
      Me.lblWait = New System.Windows.Forms.Label()
      Me.pnlCaption = New System.Windows.Forms.Panel()
      Me.lblCaption = New System.Windows.Forms.Label()
      Me.pnlBottom = New System.Windows.Forms.Panel()
      Me.pnlCaption.SuspendLayout()
      Me.SuspendLayout()
      '
      'lblRegTutors
      '
      Me.lblRegTutors.AutoSize = True
      Me.lblRegTutors.BackColor = System.Drawing.Color.Transparent
      Me.lblRegTutors.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblRegTutors.Location = New System.Drawing.Point(18, 76)
      Me.lblRegTutors.Name = "lblRegTutors"
      Me.lblRegTutors.Size = New System.Drawing.Size(79, 13)
      Me.lblRegTutors.TabIndex = 7
      Me.lblRegTutors.Text = "lblRegTutors"
      '
      'lstTutors
      '
      Me.lstTutors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lstTutors.AutoArrange = False
      Me.lstTutors.FullRowSelect = True
      Me.lstTutors.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
      Me.lstTutors.HideSelection = False
      Me.lstTutors.Location = New System.Drawing.Point(20, 76)
      Me.lstTutors.MultiSelect = False
      Me.lstTutors.Name = "lstTutors"
      Me.lstTutors.Size = New System.Drawing.Size(178, 214)
      Me.lstTutors.TabIndex = 0
      Me.lstTutors.UseCompatibleStateImageBehavior = False
      Me.lstTutors.View = System.Windows.Forms.View.Details
      '
      'lblClasses
      '
      Me.lblClasses.AutoSize = True
      Me.lblClasses.BackColor = System.Drawing.Color.Transparent
      Me.lblClasses.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblClasses.Location = New System.Drawing.Point(210, 76)
      Me.lblClasses.Name = "lblClasses"
      Me.lblClasses.Size = New System.Drawing.Size(63, 13)
      Me.lblClasses.TabIndex = 4
      Me.lblClasses.Text = "lblClasses"
      '
      'lstClasses
      '
      Me.lstClasses.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lstClasses.AutoArrange = False
      Me.lstClasses.FullRowSelect = True
      Me.lstClasses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
      Me.lstClasses.HideSelection = False
      Me.lstClasses.Location = New System.Drawing.Point(210, 76)
      Me.lstClasses.MultiSelect = False
      Me.lstClasses.Name = "lstClasses"
      Me.lstClasses.Size = New System.Drawing.Size(178, 214)
      Me.lstClasses.TabIndex = 1
      Me.lstClasses.UseCompatibleStateImageBehavior = False
      Me.lstClasses.View = System.Windows.Forms.View.Details
      '
      'lblSelect
      '
      Me.lblSelect.BackColor = System.Drawing.Color.Transparent
      Me.lblSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblSelect.Location = New System.Drawing.Point(22, 22)
      Me.lblSelect.Name = "lblSelect"
      Me.lblSelect.Size = New System.Drawing.Size(370, 40)
      Me.lblSelect.TabIndex = 8
      Me.lblSelect.Text = "lblSelect"
      '
      'lblTutorNameCaption
      '
      Me.lblTutorNameCaption.AutoSize = True
      Me.lblTutorNameCaption.Location = New System.Drawing.Point(18, 296)
      Me.lblTutorNameCaption.Name = "lblTutorNameCaption"
      Me.lblTutorNameCaption.Size = New System.Drawing.Size(106, 13)
      Me.lblTutorNameCaption.TabIndex = 9
      Me.lblTutorNameCaption.Text = "lblTutorNameCaption"
      '
      'lblTutorName
      '
      Me.lblTutorName.AutoSize = True
      Me.lblTutorName.Location = New System.Drawing.Point(136, 296)
      Me.lblTutorName.Name = "lblTutorName"
      Me.lblTutorName.Size = New System.Drawing.Size(70, 13)
      Me.lblTutorName.TabIndex = 10
      Me.lblTutorName.Text = "lblTutorName"
      '
      'lblClassNameCaption
      '
      Me.lblClassNameCaption.AutoSize = True
      Me.lblClassNameCaption.Location = New System.Drawing.Point(212, 298)
      Me.lblClassNameCaption.Name = "lblClassNameCaption"
      Me.lblClassNameCaption.Size = New System.Drawing.Size(106, 13)
      Me.lblClassNameCaption.TabIndex = 11
      Me.lblClassNameCaption.Text = "lblClassNameCaption"
      '
      'lblClassName
      '
      Me.lblClassName.AutoSize = True
      Me.lblClassName.Location = New System.Drawing.Point(330, 300)
      Me.lblClassName.Name = "lblClassName"
      Me.lblClassName.Size = New System.Drawing.Size(70, 13)
      Me.lblClassName.TabIndex = 12
      Me.lblClassName.Text = "lblClassName"
      '
      'lblWait
      '
      Me.lblWait.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.lblWait.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblWait.ForeColor = System.Drawing.Color.White
      Me.lblWait.Location = New System.Drawing.Point(36, 130)
      Me.lblWait.Name = "lblWait"
      Me.lblWait.Size = New System.Drawing.Size(340, 82)
      Me.lblWait.TabIndex = 41
      Me.lblWait.Text = "lblWait"
      Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      Me.lblWait.Visible = False
      '
      'pnlCaption
      '
      Me.pnlCaption.Controls.Add(Me.lblCaption)
      Me.pnlCaption.Location = New System.Drawing.Point(5, 153)
      Me.pnlCaption.Name = "pnlCaption"
      Me.pnlCaption.Size = New System.Drawing.Size(387, 28)
      Me.pnlCaption.TabIndex = 42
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
      Me.pnlBottom.Location = New System.Drawing.Point(21, 331)
      Me.pnlBottom.Name = "pnlBottom"
      Me.pnlBottom.Size = New System.Drawing.Size(356, 37)
      Me.pnlBottom.TabIndex = 43
      '
      'frmLogin
      '
      Me.ClientSize = New System.Drawing.Size(410, 380)
      Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.Controls.Add(Me.pnlBottom)
      Me.Controls.Add(Me.pnlCaption)
      Me.Controls.Add(Me.lblWait)
      Me.Controls.Add(Me.lblClassName)
      Me.Controls.Add(Me.lblClassNameCaption)
      Me.Controls.Add(Me.lblTutorName)
      Me.Controls.Add(Me.lblTutorNameCaption)
      Me.Controls.Add(Me.lblClasses)
      Me.Controls.Add(Me.lblRegTutors)
      Me.Controls.Add(Me.lblSelect)
      Me.Controls.Add(Me.lstClasses)
      Me.Controls.Add(Me.lstTutors)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.KeyPreview = True
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmLogin"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Login"
      Me.pnlCaption.ResumeLayout(False)
      Me.pnlCaption.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents pnlCaption As System.Windows.Forms.Panel
   Friend WithEvents lblCaption As System.Windows.Forms.Label
   Friend WithEvents pnlBottom As System.Windows.Forms.Panel

End Class
