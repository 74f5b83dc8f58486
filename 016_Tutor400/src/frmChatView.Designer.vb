Partial Class frmChatView
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlOutBG = New System.Windows.Forms.Panel()
        Me.pnlInputBG = New System.Windows.Forms.Panel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblSendChat = New System.Windows.Forms.Label()
        Me.lblEnableChat = New System.Windows.Forms.Label()
        Me.txtInput = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStripSendChat = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStripSendChatPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.pnlInputBG.SuspendLayout()
        Me.ContextMenuStripSendChat.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOutBG
        '
        Me.pnlOutBG.Location = New System.Drawing.Point(26, 58)
        Me.pnlOutBG.Name = "pnlOutBG"
        Me.pnlOutBG.Size = New System.Drawing.Size(528, 290)
        Me.pnlOutBG.TabIndex = 0
        '
        'pnlInputBG
        '
        Me.pnlInputBG.Controls.Add(Me.pnlBottom)
        Me.pnlInputBG.Controls.Add(Me.lblStatus)
        Me.pnlInputBG.Controls.Add(Me.lblSendChat)
        Me.pnlInputBG.Controls.Add(Me.lblEnableChat)
        Me.pnlInputBG.Controls.Add(Me.txtInput)
        Me.pnlInputBG.Location = New System.Drawing.Point(36, 382)
        Me.pnlInputBG.Name = "pnlInputBG"
        Me.pnlInputBG.Size = New System.Drawing.Size(516, 146)
        Me.pnlInputBG.TabIndex = 9
        '
        'pnlBottom
        '
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 117)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(516, 29)
        Me.pnlBottom.TabIndex = 13
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(32, 120)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "lblStatus"
        '
        'lblSendChat
        '
        Me.lblSendChat.AutoSize = True
        Me.lblSendChat.BackColor = System.Drawing.Color.Transparent
        Me.lblSendChat.Location = New System.Drawing.Point(18, 53)
        Me.lblSendChat.Name = "lblSendChat"
        Me.lblSendChat.Size = New System.Drawing.Size(64, 13)
        Me.lblSendChat.TabIndex = 11
        Me.lblSendChat.Text = "lblSendChat"
        '
        'lblEnableChat
        '
        Me.lblEnableChat.AutoSize = True
        Me.lblEnableChat.BackColor = System.Drawing.Color.Transparent
        Me.lblEnableChat.Location = New System.Drawing.Point(22, 1)
        Me.lblEnableChat.Name = "lblEnableChat"
        Me.lblEnableChat.Size = New System.Drawing.Size(72, 13)
        Me.lblEnableChat.TabIndex = 10
        Me.lblEnableChat.Text = "lblEnableChat"
        '
        'txtInput
        '
        Me.txtInput.AllowDrop = True
        Me.txtInput.ContextMenuStrip = Me.ContextMenuStripSendChat
        Me.txtInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInput.Location = New System.Drawing.Point(12, 73)
        Me.txtInput.Multiline = False
        Me.txtInput.Name = "txtInput"
        Me.txtInput.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.txtInput.Size = New System.Drawing.Size(354, 24)
        Me.txtInput.TabIndex = 9
        Me.txtInput.Text = "txtInput"
        '
        'ContextMenuStripSendChat
        '
        Me.ContextMenuStripSendChat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuStripSendChatPaste})
        Me.ContextMenuStripSendChat.Name = "ContextMenuStripSendChat"
        Me.ContextMenuStripSendChat.Size = New System.Drawing.Size(102, 26)
        '
        'ContextMenuStripSendChatPaste
        '
        Me.ContextMenuStripSendChatPaste.Name = "ContextMenuStripSendChatPaste"
        Me.ContextMenuStripSendChatPaste.Size = New System.Drawing.Size(101, 22)
        Me.ContextMenuStripSendChatPaste.Text = "Paste"
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'frmChatView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(759, 633)
        Me.Controls.Add(Me.pnlInputBG)
        Me.Controls.Add(Me.pnlOutBG)
        Me.MinimumSize = New System.Drawing.Size(400, 500)
        Me.Name = "frmChatView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmChatView"
        Me.pnlInputBG.ResumeLayout(False)
        Me.pnlInputBG.PerformLayout()
        Me.ContextMenuStripSendChat.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStripSendChat As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStripSendChatPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlOutBG As System.Windows.Forms.Panel
    Friend WithEvents pnlInputBG As System.Windows.Forms.Panel
    Friend WithEvents lblSendChat As System.Windows.Forms.Label
    Friend WithEvents lblEnableChat As System.Windows.Forms.Label
    Friend WithEvents txtInput As System.Windows.Forms.RichTextBox
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
