'''<summary>
'''Class frmChatCloseDialog.
'''</summary>
Partial Class frmChatCloseDialog
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlClose As System.Windows.Forms.Panel
    Friend WithEvents chkClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents lblCloseText As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlClose = New System.Windows.Forms.Panel()
        Me.chkClear = New System.Windows.Forms.CheckBox()
        Me.chkVisible = New System.Windows.Forms.CheckBox()
        Me.chkEnable = New System.Windows.Forms.CheckBox()
        Me.lblCloseText = New System.Windows.Forms.Label()
        Me.pnlClose.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlClose
        '
        Me.pnlClose.Controls.Add(Me.chkClear)
        Me.pnlClose.Controls.Add(Me.chkVisible)
        Me.pnlClose.Controls.Add(Me.chkEnable)
        Me.pnlClose.Controls.Add(Me.lblCloseText)
        Me.pnlClose.Location = New System.Drawing.Point(0, 8)
        Me.pnlClose.Name = "pnlClose"
        Me.pnlClose.Size = New System.Drawing.Size(400, 152)
        Me.pnlClose.TabIndex = 15
        '
        'chkClear
        '
        Me.chkClear.Checked = True
        Me.chkClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClear.ForeColor = System.Drawing.Color.Black
        Me.chkClear.Location = New System.Drawing.Point(38, 128)
        Me.chkClear.Name = "chkClear"
        Me.chkClear.Size = New System.Drawing.Size(346, 20)
        Me.chkClear.TabIndex = 17
        Me.chkClear.Text = "chkClear"
        Me.chkClear.Visible = False
        '
        'chkVisible
        '
        Me.chkVisible.Checked = True
        Me.chkVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVisible.ForeColor = System.Drawing.Color.Black
        Me.chkVisible.Location = New System.Drawing.Point(38, 104)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(346, 20)
        Me.chkVisible.TabIndex = 15
        Me.chkVisible.Text = "chkVisible"
        Me.chkVisible.Visible = False
        '
        'chkEnable
        '
        Me.chkEnable.Checked = True
        Me.chkEnable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnable.ForeColor = System.Drawing.Color.Black
        Me.chkEnable.Location = New System.Drawing.Point(38, 72)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(348, 18)
        Me.chkEnable.TabIndex = 14
        Me.chkEnable.Text = "chkEnable"
        Me.chkEnable.Visible = False
        '
        'lblCloseText
        '
        Me.lblCloseText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCloseText.ForeColor = System.Drawing.Color.Black
        Me.lblCloseText.Location = New System.Drawing.Point(26, 16)
        Me.lblCloseText.Name = "lblCloseText"
        Me.lblCloseText.Size = New System.Drawing.Size(358, 48)
        Me.lblCloseText.TabIndex = 16
        Me.lblCloseText.Text = "lblCloseText"
        Me.lblCloseText.Visible = False
        '
        'frmChatCloseDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(408, 214)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChatCloseDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmChatCloseDialog"
        Me.pnlClose.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
