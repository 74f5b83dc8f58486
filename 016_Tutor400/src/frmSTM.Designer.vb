<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSTM
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents btnCollapse As System.Windows.Forms.Button
    Friend WithEvents tView As System.Windows.Forms.TreeView
    Friend WithEvents gbProperty As System.Windows.Forms.GroupBox
    Friend WithEvents rbSetProp As System.Windows.Forms.RadioButton
    Friend WithEvents rbRemoveProp As System.Windows.Forms.RadioButton
    Friend WithEvents txtPropName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tmrUpdateView As System.Windows.Forms.Timer
    Friend WithEvents chkChangeProperty As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSTM))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkChangeProperty = New System.Windows.Forms.CheckBox()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.tView = New System.Windows.Forms.TreeView()
        Me.gbProperty = New System.Windows.Forms.GroupBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPropName = New System.Windows.Forms.TextBox()
        Me.rbRemoveProp = New System.Windows.Forms.RadioButton()
        Me.rbSetProp = New System.Windows.Forms.RadioButton()
        Me.tmrUpdateView = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.gbProperty.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkChangeProperty)
        Me.GroupBox1.Controls.Add(Me.btnCollapse)
        Me.GroupBox1.Controls.Add(Me.btnExpand)
        Me.GroupBox1.Controls.Add(Me.btnRefresh)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(664, 48)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'chkChangeProperty
        '
        Me.chkChangeProperty.Location = New System.Drawing.Point(259, 21)
        Me.chkChangeProperty.Name = "chkChangeProperty"
        Me.chkChangeProperty.Size = New System.Drawing.Size(235, 16)
        Me.chkChangeProperty.TabIndex = 4
        Me.chkChangeProperty.Text = "Create/Remove/Change property value"
        '
        'btnCollapse
        '
        Me.btnCollapse.Location = New System.Drawing.Point(176, 16)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(32, 24)
        Me.btnCollapse.TabIndex = 2
        Me.btnCollapse.Text = "-"
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(144, 16)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(32, 24)
        Me.btnExpand.TabIndex = 1
        Me.btnExpand.Text = "+"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(24, 16)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(112, 24)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh"
        '
        'tView
        '
        Me.tView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tView.FullRowSelect = True
        Me.tView.Location = New System.Drawing.Point(0, 48)
        Me.tView.Name = "tView"
        Me.tView.Size = New System.Drawing.Size(664, 614)
        Me.tView.Sorted = True
        Me.tView.TabIndex = 2
        '
        'gbProperty
        '
        Me.gbProperty.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.gbProperty.Controls.Add(Me.lblTarget)
        Me.gbProperty.Controls.Add(Me.Label3)
        Me.gbProperty.Controls.Add(Me.btnClose)
        Me.gbProperty.Controls.Add(Me.btnApply)
        Me.gbProperty.Controls.Add(Me.Label2)
        Me.gbProperty.Controls.Add(Me.txtValue)
        Me.gbProperty.Controls.Add(Me.Label1)
        Me.gbProperty.Controls.Add(Me.txtPropName)
        Me.gbProperty.Controls.Add(Me.rbRemoveProp)
        Me.gbProperty.Controls.Add(Me.rbSetProp)
        Me.gbProperty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbProperty.Location = New System.Drawing.Point(232, 176)
        Me.gbProperty.Name = "gbProperty"
        Me.gbProperty.Size = New System.Drawing.Size(352, 216)
        Me.gbProperty.TabIndex = 3
        Me.gbProperty.TabStop = False
        Me.gbProperty.Text = "Property "
        Me.gbProperty.Visible = False
        '
        'lblTarget
        '
        Me.lblTarget.Location = New System.Drawing.Point(88, 32)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(248, 24)
        Me.lblTarget.TabIndex = 9
        Me.lblTarget.Text = "lblTarget"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Target:"
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(240, 184)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(104, 24)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        '
        'btnApply
        '
        Me.btnApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApply.Location = New System.Drawing.Point(32, 184)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(104, 24)
        Me.btnApply.TabIndex = 6
        Me.btnApply.Text = "Apply"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Value:"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(144, 152)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(192, 20)
        Me.txtValue.TabIndex = 4
        Me.txtValue.Text = "12345678"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Property name:"
        '
        'txtPropName
        '
        Me.txtPropName.Location = New System.Drawing.Point(144, 128)
        Me.txtPropName.Name = "txtPropName"
        Me.txtPropName.Size = New System.Drawing.Size(192, 20)
        Me.txtPropName.TabIndex = 2
        Me.txtPropName.Text = "Activities/APExam/UserID"
        '
        'rbRemoveProp
        '
        Me.rbRemoveProp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbRemoveProp.Location = New System.Drawing.Point(40, 96)
        Me.rbRemoveProp.Name = "rbRemoveProp"
        Me.rbRemoveProp.Size = New System.Drawing.Size(248, 16)
        Me.rbRemoveProp.TabIndex = 1
        Me.rbRemoveProp.Text = "Remove property"
        '
        'rbSetProp
        '
        Me.rbSetProp.Checked = True
        Me.rbSetProp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbSetProp.Location = New System.Drawing.Point(40, 72)
        Me.rbSetProp.Name = "rbSetProp"
        Me.rbSetProp.Size = New System.Drawing.Size(248, 16)
        Me.rbSetProp.TabIndex = 0
        Me.rbSetProp.TabStop = True
        Me.rbSetProp.Text = "Set property"
        '
        'tmrUpdateView
        '
        Me.tmrUpdateView.Interval = 500
        '
        'frmSTM
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 662)
        Me.Controls.Add(Me.gbProperty)
        Me.Controls.Add(Me.tView)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSTM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "STM status"
        Me.GroupBox1.ResumeLayout(False)
        Me.gbProperty.ResumeLayout(False)
        Me.gbProperty.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
