<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorridor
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
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lstStudents = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colComputer = New System.Windows.Forms.ColumnHeader()
        Me.colLogin = New System.Windows.Forms.ColumnHeader()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnAcceptAll = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(6, 6, 6, 0)
        Me.lblInfo.Size = New System.Drawing.Size(424, 40)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "lblInfo"
        '
        'lstStudents
        '
        Me.lstStudents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colComputer, Me.colLogin})
        Me.lstStudents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstStudents.FullRowSelect = True
        Me.lstStudents.HideSelection = False
        Me.lstStudents.Location = New System.Drawing.Point(0, 40)
        Me.lstStudents.Name = "lstStudents"
        Me.lstStudents.Size = New System.Drawing.Size(424, 214)
        Me.lstStudents.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstStudents.TabIndex = 1
        Me.lstStudents.UseCompatibleStateImageBehavior = False
        Me.lstStudents.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 140
        '
        'colComputer
        '
        Me.colComputer.Text = "Computer"
        Me.colComputer.Width = 140
        '
        'colLogin
        '
        Me.colLogin.Text = "Login name"
        Me.colLogin.Width = 120
        '
        'lblLicense
        '
        Me.lblLicense.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblLicense.Location = New System.Drawing.Point(0, 254)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Padding = New System.Windows.Forms.Padding(6, 4, 6, 0)
        Me.lblLicense.Size = New System.Drawing.Size(424, 22)
        Me.lblLicense.TabIndex = 2
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnAccept)
        Me.pnlBottom.Controls.Add(Me.btnAcceptAll)
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 276)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(424, 40)
        Me.pnlBottom.TabIndex = 3
        '
        'btnAccept
        '
        Me.btnAccept.Location = New System.Drawing.Point(12, 8)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(130, 24)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.Text = "btnAccept"
        '
        'btnAcceptAll
        '
        Me.btnAcceptAll.Location = New System.Drawing.Point(148, 8)
        Me.btnAcceptAll.Name = "btnAcceptAll"
        Me.btnAcceptAll.Size = New System.Drawing.Size(130, 24)
        Me.btnAcceptAll.TabIndex = 1
        Me.btnAcceptAll.Text = "btnAcceptAll"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(322, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 24)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "btnClose"
        '
        'frmCorridor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(424, 316)
        Me.Controls.Add(Me.lstStudents)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.pnlBottom)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCorridor"
        Me.Text = "Corridor"
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lstStudents As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colComputer As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLogin As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLicense As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnAcceptAll As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

End Class
